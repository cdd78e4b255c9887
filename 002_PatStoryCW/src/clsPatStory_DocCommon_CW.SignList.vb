' GetSignData turns free text listing reference signs and their descriptions into two lists:
' m_lstSignData, with one entry per sign or per error message tagged with its entry number, and
' m_lstSignName_Org, with the original name and description pair of each entry parsed without
' error. The text is normalized and split into entries with a regex built from the two separators.
' Each entry is split into a name part and a description, and the name part is split into items.
' Ranges are expanded either as a shared prefix plus a number or by stepping the last character.
' IsSameSignCharType and GetSignCharType classify single-character range ends. Both lists are
' cleared first, so each call rebuilds them.
Option Explicit On
Option Strict On

Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_DocCommon_CW

    Partial Public Class ListSignData

        ''' <summary>
        ''' Both separators are pasted into regex patterns without escaping, so they act as regex
        ''' fragments there. The later Split calls, however, treat the name separator as literal
        ''' text.
        ''' </summary>
        Private Sub GetSignData(ByVal strSignText As String, ByVal strSepEachSigns As String, ByVal strSepSignName As String, ByVal blnConvertToWideChar As Boolean)

            Dim strSignTextPrep As String = ""
            Dim strSignText_One As String = ""

            Dim aryStr() As String
            Dim intLoopCnt As Integer
            Dim intLoopCnt2 As Integer
            Dim intLoopCnt3 As Integer
            Dim strFrom As String = ""
            Dim intFrom As Integer = 0
            Dim intTo As Integer = 0
            Dim blnTo As Boolean
            Dim blnNumber As Boolean

            Dim intPosTo As Integer
            Dim blnError As Boolean
            Dim blnAddFromOne As Boolean
            Dim blnWideChar As Boolean = blnConvertToWideChar
            Dim aryStrCheck() As String

            Dim mcNum As MatchCollection
            Dim mc As Match
            Dim strReplacedSignText As String

            strReplacedSignText = ""
            strFrom = ""

            ' Clearing happens before the early exits, so empty separators or empty text leave
            ' both lists empty rather than stale.
            m_lstSignData.Clear()
            m_lstSignName_Org.Clear()

            If strSepEachSigns = "" OrElse strSepSignName = "" Then
                Exit Sub
            End If

            ' If the text that PrepareText returns is empty, there is nothing to parse and both
            ' lists stay empty.
            strSignTextPrep = clsPatStory_DocCommon_CW.PrepareText(strSignText, False)

            If strSignTextPrep = "" Then
                Exit Sub
            End If
            strReplacedSignText = strSignTextPrep

            '「以及|或者|或是|或|和」は「、」に置き換える
            strReplacedSignText = Regex.Replace(strReplacedSignText & "", "(以及|或者|或是|或|和)", "、")

            ' These two passes remove half-width and full-width spaces around list punctuation, so
            ' "1 、 2" becomes "1、2" before the items are split.
            strReplacedSignText = Regex.Replace(strReplacedSignText & "", "[ 　]+([,、，・～]|[…])", "$1")
            strReplacedSignText = Regex.Replace(strReplacedSignText & "", "([,、，・～]|[…])[ 　]+", "$1")

            ' Runs of a separator collapse into one, so blank lines or repeated spaces do not
            ' produce empty entries or empty name parts.
            strReplacedSignText = Regex.Replace(strReplacedSignText & "", "(" & strSepEachSigns & ")+", strSepEachSigns)
            strReplacedSignText = Regex.Replace(strReplacedSignText & "", "(" & strSepSignName & ")+", strSepSignName)
            ' Strips bracketed number tags such as 【0012】 together with the whitespace that
            ' follows them.
            strReplacedSignText = Regex.Replace(strReplacedSignText & "", "【\d+】\s*", "")

            ' The entry pattern requires a terminating entry separator, so one is appended to let
            ' the last entry match too.
            strReplacedSignText &= strSepEachSigns

            Dim strPat As String
            ' Group 1 lazily captures the shortest text that contains a name separator and is
            ' followed by an entry separator, so each match is one "sign<sep>description" entry.
            ' For example, with a newline between entries and a space as the name separator, "10
            ' frame\n11 shaft\n" gives "10 frame" and "11 shaft".
            strPat = "(" _
                       & "(" _
                         & "[　 \t]" _
                         & "|." _
                       & ")*?" _
                       & strSepSignName _
                       & "(" _
                         & "[　 \t]" _
                         & "|." _
                       & ")*?" _
                     & ")" _
                     & strSepEachSigns

            mcNum = Regex.Matches(strReplacedSignText & "", strPat)

            Dim strSignName_Org As String
            Dim aryStr2() As String
            Dim intCntKakko As Integer
            Dim intCntKakkoClose As Integer

            ' This counter gives the 1-based entry number used in messages and in every SignData.
            ' It advances once per match, including entries that fail.
            intLoopCnt = 0

            For Each mc In mcNum
                blnError = False

                strSignName_Org = mc.Groups.Item(1).Value
                ' Trailing "・" marks and whitespace are dropped before the empty check.
                strSignName_Org = Regex.Replace(strSignName_Org & "", "・+\s*$", "")

                If strSignName_Org = "" Then
                    Continue For
                End If

                ' An entry with no name separator yields one part and gets the "separate sign and
                ' description with a space" message.
                aryStr2 = Split(strSignName_Org, strSepSignName)

                If aryStr2.Length < 2 Then
                    m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                   True,
                                                   clsUtil_CW.GetStringFormat("（{0}行目）符号和说明之间用空格分开。",
                                                                   CStr(intLoopCnt + 1)),
                                                   strSignName_Org))
                    blnError = True
                End If

                If blnError = False Then
                    Dim strSignName As String = ""
                    Dim strSignName_CleansingKakko As String = ""
                    Dim strDescription As String = ""
                    Dim kvp As KeyValuePair(Of String, String)

                    strSignName = Trim(aryStr2(0))
                    strSignName_CleansingKakko = strSignName
                    ' Parentheses are only rewritten when opening and closing counts match and are
                    ' non-zero. Outer brackets are stripped and inner ones become commas, so
                    ' "10(11)" becomes "10，11" and "(10)(11)" becomes "10，，11", whose empty middle
                    ' item is skipped later.
                    intCntKakko = Regex.Matches(strSignName_CleansingKakko & "", "[\(（]").Count
                    intCntKakkoClose = Regex.Matches(strSignName_CleansingKakko & "", "[\)）]").Count

                    If intCntKakko = intCntKakkoClose AndAlso
                         intCntKakko > 0 Then
                        strSignName_CleansingKakko = Regex.Replace(strSignName_CleansingKakko & "", "^\s*[\(\)（）]+", "")
                        strSignName_CleansingKakko = Regex.Replace(strSignName_CleansingKakko & "", "[\(\)（）]+\s*$", "")
                        strSignName_CleansingKakko = Regex.Replace(strSignName_CleansingKakko & "", "[\(\)（）]", "，")
                    End If

                    strDescription = Trim(aryStr2(1))

                    ' A description must not start with anything other than hiragana, katakana,
                    ' CJK ideographs, or half-width or full-width Latin letters. For example, with
                    ' a space as the separator, "10 20 frame" gives the description "20", which
                    ' starts with a digit and is reported as a missing separator.
                    If Regex.IsMatch(strDescription & "", "^([^\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}A-Za-z" _
                                            & ChrW(65313) & "-" & ChrW(65338) & ChrW(65345) & "-" & ChrW(65370) & "]|・)+") =
                                              True Then
                        m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                       True,
                                                       clsUtil_CW.GetStringFormat("（{0}行目）符号和说明之间用空格分开。",
                                                                       CStr(intLoopCnt + 1)),
                                                       strSignName_Org))
                        ' Incrementing here and continuing skips the shared increment at the end
                        ' of the loop, so the counter still advances exactly once.
                        intLoopCnt = intLoopCnt + 1
                        Continue For
                    End If

                    ' The pair keeps the name as written, before bracket cleanup. It is recorded
                    ' only if no item of the entry ends in error.
                    kvp = New KeyValuePair(Of String, String)(strSignName, strDescription)
                    ' Full-width commas and "・" are normalized to "、", so "10，11・12" splits into
                    ' three items.
                    strSignName_CleansingKakko = Replace(strSignName_CleansingKakko, "，", "、", , , CompareMethod.Text)
                    strSignName_CleansingKakko = Replace(strSignName_CleansingKakko, "・", "、", , , CompareMethod.Text)

                    aryStr = Split(strSignName_CleansingKakko,
                                   "、", , CompareMethod.Text)

                    For intLoopCnt2 = 0 To aryStr.Length - 1
                        blnTo = False
                        blnNumber = False

                        intFrom = 0
                        intTo = 0

                        strFrom = ""
                        strSignText_One = clsUtil_CW.ConvNarrowChar(aryStr(intLoopCnt2))

                        ' On an error, range ends aryStr2(0) through aryStr2(intPosTo) are still
                        ' added as plain signs. The default of 1 adds both ends, 0 adds only the
                        ' start, and -1 adds neither.
                        intPosTo = 1

                        ' "到" is treated like "～", so "1到5" is parsed as the range 1～5.
                        Dim strSignText_One_join As String = Regex.Replace(strSignText_One & "", "[到]", "～")

                        If strSignText_One <> "" Then
                            If InStr(strSignText_One_join, "～", CompareMethod.Text) > 0 Then
                                aryStr2 = Split(strSignText_One_join,
                                           "～", , CompareMethod.Text)

                                blnAddFromOne = False
                                ' blnAddFromOne is set when the item starts with the range start
                                ' followed by ChrW(20174). In that case the error branches below
                                ' add only the start sign, with no message.
                                If aryStr2.Length > 1 Then
                                    If Regex.IsMatch(strSignText_One & "",
                                                     "^" & Regex.Escape(aryStr2(0) & ChrW(20174))) =
                                         True Then
                                        blnAddFromOne = True
                                    End If
                                End If

                                aryStrCheck = Split(aryStr(intLoopCnt2), "～", , CompareMethod.Text)
                                blnWideChar = True

                                If blnConvertToWideChar = False AndAlso clsUtil_CW.IsHankaku(aryStrCheck(0)) = True Then
                                    blnWideChar = False
                                End If

                                ' The range checks run in order: exactly two parts, neither side
                                ' empty, no digits-only side paired with a side containing
                                ' non-digits, and only allowed characters on both sides. Because
                                ' of the blnError guard, at most one message is produced per
                                ' entry.
                                If aryStr2.Length <> 2 Then
                                    If Not blnError Then
                                        blnError = True

                                        If blnAddFromOne = True Then
                                            intPosTo = 0
                                        Else
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           True,
                                                                           clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                           CStr(intLoopCnt + 1)),
                                                                           strSignName_Org))

                                            If aryStr2.Length < 2 Then
                                                intPosTo = aryStr2.Length - 1
                                            End If
                                        End If
                                    End If
                                ElseIf aryStr2(0) = "" OrElse aryStr2(1) = "" Then
                                    If Not blnError Then
                                        blnError = True

                                        If blnAddFromOne = True Then
                                            intPosTo = 0
                                        Else
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           True,
                                                                           clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                           CStr(intLoopCnt + 1)),
                                                                           strSignName_Org))
                                        End If
                                    End If
                                ElseIf Regex.IsMatch(aryStr2(0) & "", "^\d+$") = True AndAlso
                                   Regex.IsMatch(aryStr2(1) & "", "[^\d]") = True Then

                                    If Not blnError Then
                                        blnError = True

                                        If blnAddFromOne = True Then
                                            intPosTo = 0
                                        Else
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           True,
                                                                           clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                           CStr(intLoopCnt + 1)),
                                                                           strSignName_Org))
                                        End If
                                    End If
                                ElseIf Regex.IsMatch(aryStr2(1) & "", "^\d+$") = True AndAlso
                                  Regex.IsMatch(aryStr2(0) & "", "[^\d]") = True Then

                                    If Not blnError Then
                                        blnError = True

                                        If blnAddFromOne = True Then
                                            intPosTo = 0
                                        Else
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           True,
                                                                           clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                           CStr(intLoopCnt + 1)),
                                                                           strSignName_Org))
                                        End If
                                    End If
                                Else
                                    Dim blnSignError As Boolean
                                    ' Allowed sign characters are ASCII letters, digits, hyphen,
                                    ' underscore, apostrophes and Greek letters. A bad start
                                    ' suppresses both ends (-1) and always gives a message. A bad
                                    ' end keeps the start only, with a message unless
                                    ' blnAddFromOne is set.
                                    If Regex.IsMatch(aryStr2(0) & "", "[^a-zA-Z_0-9\-_'’" _
                                                                     & ChrW(913) & "-" & ChrW(937) _
                                                                     & ChrW(945) & "-" & ChrW(969) & "]") = True OrElse
                                       Regex.IsMatch(aryStr2(1) & "", "[^a-zA-Z_0-9\-_'’" _
                                                                      & ChrW(913) & "-" & ChrW(937) _
                                                                      & ChrW(945) & "-" & ChrW(969) & "]") = True Then
                                        If Not blnError Then
                                            blnError = True
                                            blnSignError = False

                                            If Regex.IsMatch(aryStr2(0) & "", "[^a-zA-Z_0-9\-_'’" _
                                                                              & ChrW(913) & "-" & ChrW(937) _
                                                                              & ChrW(945) & "-" & ChrW(969) & "]") = True Then
                                                blnSignError = True
                                                intPosTo = -1
                                            Else
                                                If blnAddFromOne = False Then
                                                    blnSignError = True
                                                End If
                                                intPosTo = 0
                                            End If

                                            If blnSignError = True Then
                                                m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                                                    True,
                                                                                                    clsUtil_CW.GetStringFormat("（{0}行目）的符号用英文和数字。",
                                                                                                                    CStr(intLoopCnt + 1)),
                                                                                                    strSignName_Org))
                                            End If
                                        End If
                                    Else
                                        ' Single-character ends must be of the same known kind.
                                        ' "a～α" mixes Latin and Greek, so it is rejected.
                                        If Len(aryStr2(0)) = 1 AndAlso
                                           Len(aryStr2(1)) = 1 AndAlso
                                           IsSameSignCharType(aryStr2(0), aryStr2(1)) = False Then
                                            If Not blnError Then
                                                blnError = True

                                                If blnAddFromOne = True Then
                                                    intPosTo = 0
                                                Else
                                                    m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                                   True,
                                                                                   clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                                   CStr(intLoopCnt + 1)),
                                                                                   strSignName_Org))
                                                End If
                                            End If
                                        ElseIf Len(aryStr2(1)) > 1 Then
                                            ' The loop tries shared prefixes of growing length k.
                                            ' At each k it accepts either a last-position pair
                                            ' that ReratedSubScript accepts, or numeric tails
                                            ' where from < to < from + 20. For example, "A1～A12"
                                            ' fails at k=0 because "A1" is not numeric, and
                                            ' succeeds at k=1 with prefix "A" and tails 1 and 12.
                                            ' "1～30" fails because 30 is not below 21.
                                            For intLoopCnt3 = 0 To Len(aryStr2(0)) - 1
                                                ' begin_足
                                                strFrom = Left(aryStr2(0), intLoopCnt3)
                                                If Left(aryStr2(1), intLoopCnt3) = strFrom Then
                                                    If Len(aryStr2(0)) = Len(aryStr2(1)) AndAlso
                                                       intLoopCnt3 = Len(aryStr2(0)) - 1 AndAlso
                                                       ReratedSubScript(Right(aryStr2(0), 1),
                                                                        Right(aryStr2(1), 1)) Then
                                                        blnTo = True
                                                        Exit For
                                                    End If
                                                    mc = Regex.Match(Mid(aryStr2(0), intLoopCnt3 + 1) & "", "^\d+$")

                                                    If mc.Success = True Then
                                                        Dim strNumFrom As String = clsUtil_CW.ConvNarrowChar(mc.Value)

                                                        ' TryParse keeps digit runs too long for Integer
                                                        ' from throwing. Such a range just falls through to
                                                        ' the error message.
                                                        If Integer.TryParse(strNumFrom, intFrom) Then
                                                            mc = Regex.Match(Mid(aryStr2(1), intLoopCnt3 + 1) & "", "^\d+$")

                                                            If mc.Success = True Then
                                                                Dim strNum As String = clsUtil_CW.ConvNarrowChar(mc.Value)

                                                                If Integer.TryParse(strNum, intTo) = True AndAlso
                                                                                    intFrom < intTo AndAlso
                                                                                    intTo < intFrom + 20 Then
                                                                    blnTo = True
                                                                    blnNumber = True
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    'end_足
                                                End If
                                            Next intLoopCnt3

                                            ' If no prefix length produced a valid range, the item
                                            ' is reported as a bad range.
                                            If blnTo = False AndAlso blnError = False Then
                                                blnError = True

                                                m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                               True,
                                                                               clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                               CStr(intLoopCnt + 1)),
                                                                               strSignName_Org))
                                            End If
                                        End If
                                    End If
                                End If

                                ' A numeric range expands as prefix plus number. A blnAddFromOne
                                ' range with unequal end lengths falls back to error mode, which
                                ' adds only the start. Every other range steps through the
                                ' character codes of the last character.
                                If blnError = False Then
                                    If blnNumber = True Then
                                        ' Each expanded sign carries the entry's description. For
                                        ' example, "A1～A12" adds "A1" through "A12", which is 12
                                        ' entries.
                                        For intLoopCnt3 = intFrom To intTo
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           False,
                                                                           strFrom & intLoopCnt3.ToString(),
                                                                           strDescription))
                                        Next intLoopCnt3
                                    ElseIf blnAddFromOne = True AndAlso Len(aryStr2(0)) <> Len(aryStr2(1)) Then
                                        blnError = True
                                        intPosTo = 0
                                    Else
                                        Dim strNewFrom As String = Left(aryStr2(0), Len(aryStr2(0)) - 1)
                                        Dim asciF As Integer
                                        Dim asciMax As Integer = Asc(Right(aryStr2(1), 1))

                                        ' A descending range such as "d～a" gets a message. The
                                        ' loop below then adds nothing, and the error block adds
                                        ' "d" and "a" as plain signs.
                                        If asciMax < Asc(Right(aryStr2(0), 1)) Then
                                            blnError = True

                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           True,
                                                                           clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。",
                                                                                           CStr(intLoopCnt + 1)),
                                                                           strSignName_Org))
                                        End If

                                        ' For example, "a～d" adds "a", "b", "c" and "d", each
                                        ' keeping the characters before the last one of the start
                                        ' as a prefix.
                                        For asciF = Asc(Right(aryStr2(0), 1)) To asciMax
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           False,
                                                                           strNewFrom & Chr(asciF).ToString(),
                                                                           strDescription))
                                        Next
                                    End If
                                End If

                                ' After a range error, the surviving ends are added and the rest
                                ' of the entry's items are skipped, so later items in the same
                                ' entry are not parsed.
                                If blnError = True Then
                                    For intLoopCnt3 = 0 To intPosTo
                                        If aryStr2(intLoopCnt3) <> "" Then
                                            m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                           False,
                                                                           aryStr2(intLoopCnt3),
                                                                           strDescription))
                                        End If
                                    Next
                                    Exit For
                                End If
                            ElseIf Regex.IsMatch(strSignText_One & "",
                                                 "[^a-zA-Z_0-9\-_'’" _
                                                 & ChrW(913) & "-" & ChrW(937) _
                                                 & ChrW(945) & "-" & ChrW(969) & "]") = True Then
                                ' A non-range item with disallowed characters gets a message, but
                                ' later items of the entry are still processed. The guard prevents
                                ' a second message for the same entry.
                                If Not blnError Then
                                    m_lstSignData.Add(New SignData(intLoopCnt + 1,
                                                                   True,
                                                                   clsUtil_CW.GetStringFormat("（{0}行目）的符号用英文和数字。",
                                                                                   CStr(intLoopCnt + 1)), strSignName_Org))

                                    blnError = True
                                End If
                            Else
                                ' A valid single sign is stored as it appears after splitting, not
                                ' in the narrowed form used for the checks.
                                m_lstSignData.Add(
                                    New SignData(intLoopCnt + 1,
                                                 False,
                                                 aryStr(intLoopCnt2),
                                                 strDescription))
                            End If
                        End If
                    Next intLoopCnt2

                    ' Only entries that finish with no error contribute their original name and
                    ' description pair.
                    If Not blnError Then
                        m_lstSignName_Org.Add(kvp)
                    End If
                End If

                ' The counter advances here for every path except the description check, which
                ' advances it itself before continuing.
                intLoopCnt = intLoopCnt + 1
            Next
        End Sub

        ''' <summary>
        ''' Returns True only when both characters share a known kind. "a" and "Z" are both AlphaBet
        ''' and match, "a" and "1" do not, and two Unknown characters also return False.
        ''' </summary>
        Private Function IsSameSignCharType(ByVal str1 As String, str2 As String) As Boolean
            Dim st1 As SIGN_CHAR_TYPE = GetSignCharType(str1)
            Dim st2 As SIGN_CHAR_TYPE = GetSignCharType(str2)

            Return (st1 <> SIGN_CHAR_TYPE.Unknown AndAlso st1 = st2)
        End Function

        ''' <summary>
        ''' Classification is by whole-string regex, so any input longer than one character, or
        ''' empty, is Unknown. Full-width Latin letters count as AlphaBet, and \d also accepts
        ''' non-ASCII Unicode digits.
        ''' </summary>
        Private Function GetSignCharType(ByVal strChar As String) As SIGN_CHAR_TYPE
            strChar = strChar & ""

            If Regex.IsMatch(strChar & "", "^\d$") = True Then
                Return SIGN_CHAR_TYPE.Numeric
            ElseIf Regex.IsMatch(strChar & "", "^[A-Za-z" _
                                       & ChrW(65313) & "-" & ChrW(65338) & ChrW(65345) & "-" & ChrW(65370) _
                                       & "]$") = True Then
                Return SIGN_CHAR_TYPE.AlphaBet
            ElseIf Regex.IsMatch(strChar & "", "^[" _
                                       & ChrW(913) & "-" & ChrW(937) _
                                       & ChrW(945) & "-" & ChrW(969) _
                                       & "]$") = True Then
                Return SIGN_CHAR_TYPE.Greek
            End If

            Return SIGN_CHAR_TYPE.Unknown
        End Function

    End Class
End Class

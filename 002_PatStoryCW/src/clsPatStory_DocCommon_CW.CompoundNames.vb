' Extracts candidate term strings from claim or document text using regular expressions and
' returns each distinct hit once, in order of first appearance. Before matching, the extractors
' remove spaces and turn ・ into a full-width space, which none of the term patterns accept, so it
' acts as a break. The extractors that take objCWInfo build an alternation from the dtExcept rows
' whose 種別 is "1" and use it to trim listed nouns from the start or end of a hit.
' GetSignListFromDocTextC does no matching of its own: it calls GetWordsFromDocText and flattens
' the sampled words it gets back into SignWord entries.
Imports Microsoft.Office.Interop.Word
Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' Scans the text repeatedly, taking the leftmost match of strMatching each time. It trims the
    ''' match down to a bracket-balanced, fully matching term and records it, then cuts the text
    ''' through the consumed part before the next scan. When blnAllowLastBracket is True, the
    ''' pattern has one extra alternative: a kana or ideograph run followed by parenthesised groups
    ''' that start with a Latin letter.
    ''' </summary>
    Public Shared Function GetCompoundNameList(strText As String, objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, Optional blnAllowLastBracket As Boolean = True) As List(Of String)
        Dim strMeigen, strMatching, strMatchingES, strTmp As String
        Dim strKey, strVal, strRes, strPat, strMark, strParen As String
        Dim strStop, strMatchingParen, strMatchingParenStop, strWord As String
        Dim strPrevChar As String
        Dim lstMeigen, lstS, lstT As List(Of String)
        Dim dicPairParen As Dictionary(Of String, String)
        Dim dicStackParen As Dictionary(Of String, List(Of Integer))
        Dim lstStackParen As List(Of Integer)
        Dim lstListParen As List(Of KeyValuePair(Of String, Integer))
        Dim iStopParen, iStopBracket, iMinIndex As Integer
        Dim blnIsEndComma, blnIsLastParen As Boolean
        Dim objMatch, objMatchWord, objMatchCompound, objMatchParen As Match
        Dim objMatchList As MatchCollection
        Dim blnIgnoreLastParen, blnEndOkParen As Boolean

        strMeigen = ""

        GetCompoundNameList = New List(Of String)

        dicPairParen = New Dictionary(Of String, String)
        dicStackParen = New Dictionary(Of String, List(Of Integer))

        strTmp = strText
        If blnAllowLastBracket = True Then
            strMatching = "((\p{IsKatakana}+([\(（][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\)）])?([\-‐－―ー])?)?([\(（\[［\{｛〔]?([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\-‐－―ー])?(\d+([HＨ])?|[sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ]|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*(([\-‐－―=＝,，\.．;；]|#@#@[、､]#@#@)(\d+([HＨ])?|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*)*[\)）]?[\-‐－―ー](([sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ])[\-‐－―ー]|#@#@[、､]#@#@|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝,，\.．;；'’′\(（\[［\{｛〔\)）\]］\}｝〕])+([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\)）\]］\}｝〕]|[\-‐－―ー]\d+['’′]*)|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]*[\(（]\p{IsKatakana}+[\)）][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])*)|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])+)"
        Else
            strMatching = "(\p{IsKatakana}+([\(（][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\)）])?([\-‐－―ー])?)?([\(（\[［\{｛〔]?([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\-‐－―ー])?(\d+([HＨ])?|[sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ]|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*(([\-‐－―=＝,，\.．;；]|#@#@[、､]#@#@)(\d+([HＨ])?|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])['’′]*)*[\)）]?[\-‐－―ー](([sｓ][eｅ][cｃ]|[tｔ][eｅ][rｒ][tｔ])[\-‐－―ー]|#@#@[、､]#@#@|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝,，\.．;；'’′\(（\[［\{｛〔\)）\]］\}｝〕])+([\p{IsKatakana}\p{IsCJKUnifiedIdeographs}\)）\]］\}｝〕]|[\-‐－―ー]\d+['’′]*)|[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]*[\(（]\p{IsKatakana}+[\)）][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])*)"
        End If
        strMatchingES = "^" & strMatching & "$"

        dicPairParen.Add("）", "（")
        dicPairParen.Add("］", "［")
        dicPairParen.Add("｝", "｛")
        dicPairParen.Add("〕", "〔")

        ' Rows are ordered by descending 文字数, so longer nouns come first in the alternation and
        ' are tried before shorter ones.
        lstMeigen = (From detMeigen As DataRow In objCWInfo.dtExcept.Rows Where detMeigen.Item("種別") = "1" Order By CInt(detMeigen.Item("文字数")) Descending Select CStr(detMeigen.Item("名詞"))).ToList
        For Each strMark In lstMeigen
            If strMark <> "" Then
                If strMeigen <> "" Then strMeigen &= "|"
                strMeigen &= strMark
            End If
        Next
        If strMeigen <> "" Then strMeigen = "(" & strMeigen & ")"

        ' This builds the same alternation again, here for stripping from the front. With
        ' "^(AB|ABC)" applied to "ABCD", only "AB" would be removed, so the longest-first order is
        ' what lets a whole longer noun be removed.
        lstS = (From detS As DataRow In objCWInfo.dtExcept.Rows Where detS.Item("種別") = "1" Order By CInt(detS.Item("文字数")) Descending Select CStr(detS.Item("名詞"))).ToList
        strMatchingParenStop = ""
        For Each strMark In lstS
            If strMark <> "" Then
                If strMatchingParenStop <> "" Then strMatchingParenStop &= "|"
                strMatchingParenStop &= strMark
            End If
        Next
        If strMatchingParenStop <> "" Then strMatchingParenStop = "(" & strMatchingParenStop & ")"

        strTmp = Replace(strTmp, " ", "", , , CompareMethod.Text)
        strTmp = Replace(strTmp, "・", "　")
        strTmp = Replace(strTmp, "以及", "以及")
        ' Quantity expressions (a number with an optional decimal and a unit-like suffix) are
        ' replaced by a full-width space so they cannot be read as part of a term. The lookahead
        ' group keeps the following character.
        strTmp = Regex.Replace("" & strTmp, "约?\d+([\.．]\d+)?(千|毫|微)?(麻尔|克)(?<AFTER>[^\p{IsKatakana}]|$)", "　${AFTER}")
        strTmp = Regex.Replace("" & strTmp, "约?\d+([\.．]\d+)?([kｋmｍμ]?([gｇ]|[mｍ][oｏ][lｌ]))", "　")
        strTmp = Regex.Replace("" & strTmp, "约?\d+([\.．]\d+)?((质量|重量)(部|[%％])|[wｗ][tｔ][%％])", "　")
        ' Wraps a 、 that follows a number or single-letter token in #@#@ markers, for example
        ' "2、3" becomes "2#@#@、#@#@3". Only commas marked this way are accepted as separators
        ' inside the pattern.
        strTmp = Regex.Replace("" & strTmp, "(?<KEY>(\d+([HＨ])?|[oｏmｍpｐnｎNＮRＲSＳtｔα-ω])(['’′])*)(?<COMMA>[、､])", "${KEY}#@#@${COMMA}#@#@")

        Do
            strWord = ""
            objMatch = Regex.Match("" & strTmp, strMatching)
            If objMatch.Success = False Then Exit Do
            strPat = objMatch.Value
            strMark = strPat

            ' Mid is 1-based, so for a match at 0-based index 3, Mid(strTmp, 3, 1) returns the
            ' character just before the match. If that character is an ASCII or Greek letter or a
            ' digit, the hit is part of a longer token: it is skipped, and the loop only consumes
            ' it.
            iMinIndex = objMatch.Index
            If iMinIndex > 0 Then
                strPrevChar = Mid(strTmp, iMinIndex, 1)
                If Regex.IsMatch("" & strPrevChar, "^[\dA-Za-zＡ-Ｚａ-ｚα-ω]$") Then strWord = strPrevChar & strMark
            End If
            If strWord = "" Then

                strMatchingParen = strPat

                ' Bracketed groups that contain . or ; are overwritten with the same number of
                ' full-width spaces, so character positions stay aligned with strMark.
                objMatchList = Regex.Matches("" & strPat, "[\(（\[［\{｛〔][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―ー,，\.．;；'’′]+[\)）\]］\}｝〕]")
                For Each objMatchParen In objMatchList
                    strParen = objMatchParen.Value
                    If Regex.IsMatch("" & strParen, "[\.．;；]") = True Then
                        strMatchingParen = Replace(strMatchingParen, strParen, clsUtil_CW.RepeatString("　", strParen.Length))
                    End If
                Next
                ' The leftmost match starts after the last closing bracket that comes before the
                ' first remaining . or ;. strMark is cut there. If no closing bracket precedes it,
                ' the match starts at 0 and strMark becomes empty.
                objMatchParen = Regex.Match("" & strMatchingParen, "[^\)）\]］\}｝〕]*?[\.．;；]")
                If objMatchParen.Success = True Then
                    strMark = Left(strMark, objMatchParen.Index)
                End If

                objMatchCompound = Regex.Match("" & strMark, "([\(（][^\)）]*[\)）])+$")
                If objMatchCompound.Success = True Then
                    iStopParen = strMark.Length
                    strStop = objMatchCompound.Value

                    ' Trailing groups are visited right to left, and any group whose content is
                    ' neither a Latin-led token nor contains katakana moves the cut to its start.
                    ' The leftmost such group therefore wins: for example, "ABC(x)(1)" is cut to
                    ' "ABC(x)". Positions inside strStop are offset by objMatchCompound.Index.
                    objMatchList = Regex.Matches("" & strStop, "[\(（](?<WORD>[^\)）]*)[\)）]", RegexOptions.RightToLeft)
                    For Each objMatchParen In objMatchList
                        strParen = objMatchParen.Groups("WORD").Value
                        If Regex.IsMatch("" & strParen, "(^[A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*$|\p{IsKatakana})") = False Then
                            iStopParen = objMatchCompound.Index + objMatchParen.Index
                        End If
                    Next
                    strMark = Left(strMark, iStopParen)
                End If

                ' Drops a trailing opening bracket that was never closed, together with everything
                ' after it.
                strMark = Regex.Replace("" & strMark, "[\(（\[［\{｛〔][^\)）\]］\}｝〕]*$", "")
                ' One stack of opening-bracket positions is kept per full-width opener in
                ' dicPairParen, and the stacks are reset for each candidate.
                dicStackParen.Clear()
                For Each strVal In dicPairParen.Values
                    dicStackParen.Add(strVal, New List(Of Integer))
                Next
                strMatchingParen = "[\(（\[［\{｛〔\)）\]］\}｝〕]"

                objMatchList = Regex.Matches("" & strMark, strMatchingParen)
                blnIgnoreLastParen = False
                For Each objMatchParen In objMatchList
                    strKey = clsUtil_CW.ConvWideChar(objMatchParen.Value)
                    ' Each character, after ConvWideChar, is looked up among the full-width
                    ' closers. A closer pops the stack of its opener, and anything else is pushed
                    ' as an opener.
                    If dicPairParen.ContainsKey(strKey) = True Then
                        strKey = dicPairParen(strKey)
                        lstStackParen = dicStackParen(strKey)
                        If lstStackParen.Count > 0 Then
                            ' The closer is the last character and closes the only opener of its
                            ' kind, which sits at index 0. This means the whole mark is wrapped in
                            ' one pair, such as "（AB）", so both ends are stripped later.
                            If lstStackParen.Count = 1 Then
                                If lstStackParen(0) = 0 Then
                                    If objMatchParen.Index = strMark.Length - 1 Then
                                        blnIgnoreLastParen = True
                                    End If
                                End If
                            End If
                            lstStackParen.RemoveAt(lstStackParen.Count - 1)
                        Else
                            ' A closer with no matching opener ends the term just before it, and
                            ' scanning stops.
                            strMark = Left(strMark, objMatchParen.Index)
                            Exit For
                        End If
                    Else
                        dicStackParen(strKey).Add(objMatchParen.Index)
                    End If
                Next

                ' Among the openers left unclosed, the earliest position decides the cut. An
                ' opener at index 0 only removes the first character, while a later one truncates
                ' before it. The wrap flag is cleared because the brackets no longer form one
                ' enclosing pair.
                lstListParen = (From objKeyVal In dicStackParen Where objKeyVal.Value.Count > 0 Order By objKeyVal.Value(0) Select New KeyValuePair(Of String, Integer)(objKeyVal.Key, objKeyVal.Value(0))).ToList

                If lstListParen.Count > 0 Then
                    blnIgnoreLastParen = False
                    iStopBracket = lstListParen(0).Value
                    If iStopBracket = 0 Then
                        strMark = Mid(strMark, 2)
                    Else
                        strMark = Left(strMark, iStopBracket)
                    End If
                End If

                ' The trimmed mark must still match the whole anchored pattern. strWord keeps the
                ' #@#@ markers so that it can be found in strTmp when the text is cut.
                If Regex.IsMatch("" & strMark, strMatchingES) Then
                    strWord = strMark
                    strMark = Replace(strMark, "#@#@", "")
                    strMark = Replace(strMark, "#@#@", "")
                    If blnIgnoreLastParen = True Then
                        strMark = Mid(strMark, 2, strMark.Length - 2)
                    End If
                    If blnAllowLastBracket = False Then
                        strMark = Regex.Replace("" & strMark, "([\(（][A-Za-zＡ-Ｚａ-ｚ][\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―=＝]*[\)）])+$", "")
                    End If
                    ' Removes a dtExcept noun from the end of the term.
                    If strMeigen <> "" Then
                        strMark = Regex.Replace("" & strMark, strMeigen & "$", "")
                    End If
                    If strMark <> "" Then
                        If GetCompoundNameList.Contains(strMark) = False Then
                            ' Removes a leading dtExcept noun. The result is kept only if nothing
                            ' was removed or the remainder still fully matches the pattern.
                            If strMatchingParenStop = "" Then
                                GetCompoundNameList.Add(strMark)
                            Else
                                strRes = strMark
                                strMark = Regex.Replace("" & strMark, "^" & strMatchingParenStop, "")
                                If strMark = strRes OrElse Regex.IsMatch("" & strMark, strMatchingES) Then
                                    GetCompoundNameList.Add(strMark)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' A trimmed mark that fails the full match is discarded, and the whole raw
                    ' match is consumed so the loop advances.
                    strWord = strPat
                End If
            End If

            ' Lazily deletes everything up to and including the first occurrence of strWord, so
            ' the next iteration starts after the handled hit.
            strTmp = Regex.Replace("" & strTmp, "^[\s\S]*?" & Regex.Escape(strWord), "")
        Loop
    End Function

    Public Shared Function GetTypeEtcNameList(strText As String) As List(Of String)
        Dim strTmp, strMark As String
        Dim objMatch As Match
        Dim objMatchList As MatchCollection

        GetTypeEtcNameList = New List(Of String)

        strTmp = strText

        strTmp = Replace(strTmp, " ", "", , , CompareMethod.Text)
        strTmp = Replace(strTmp, "・", "　")

        ' Collects runs of digits, Latin or Greek letters and hyphens that end in 型, 形 or 系, for
        ' example "A-1型".
        objMatchList = Regex.Matches("" & strTmp, "[\dA-Za-zＡ-Ｚａ-ｚα-ω\-‐－―ー]+(型|形|系)")
        For Each objMatch In objMatchList
            strMark = objMatch.Value
            If GetTypeEtcNameList.Contains(strMark) = False Then
                GetTypeEtcNameList.Add(strMark)
            End If
        Next
    End Function

    Public Shared Function GetWordWithHyphen(strText As String, objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo) As List(Of String)
        Dim lstMeigen, lstS, lstT As List(Of String)
        Dim strMeigen, strMatchingParen, strMatchingParenStop, strTmp, strMark As String
        Dim objMatch As Match
        Dim objMatchList As MatchCollection

        GetWordWithHyphen = New List(Of String)

        strTmp = strText
        strMeigen = ""
        strMatchingParenStop = ""

        strTmp = Replace(strTmp, " ", "", , , CompareMethod.Text)
        strTmp = Replace(strTmp, "・", "　")

        lstMeigen = (From detMeigen As DataRow In objCWInfo.dtExcept.Rows Where detMeigen.Item("種別") = "1" Order By CInt(detMeigen.Item("文字数")) Descending Select CStr(detMeigen.Item("名詞"))).ToList
        For Each strMark In lstMeigen
            If strMark <> "" Then
                If strMeigen <> "" Then strMeigen &= "|"
                strMeigen &= strMark
            End If
        Next
        If strMeigen <> "" Then strMeigen = "(" & strMeigen & ")"

        lstS = (From detS As DataRow In objCWInfo.dtExcept.Rows Where detS.Item("種別") = "1" Order By CInt(detS.Item("文字数")) Descending Select CStr(detS.Item("名詞"))).ToList
        For Each strMark In lstS
            If strMark <> "" Then
                If strMatchingParenStop <> "" Then strMatchingParenStop &= "|"
                strMatchingParenStop &= strMark
            End If
        Next
        If strMatchingParenStop <> "" Then strMatchingParenStop = "(" & strMatchingParenStop & ")"

        ' Matches two kana or ideograph runs joined by one hyphen or dash.
        objMatchList = Regex.Matches("" & strTmp, "[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+[\-‐－―][\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]+")
        For Each objMatch In objMatchList
            strMark = objMatch.Value
            ' Removes a leading dtExcept noun and then a trailing one, using the same
            ' longest-first alternation.
            If strMeigen <> "" Then strMark = Regex.Replace("" & strMark, "^" & strMeigen, "")
            If strMatchingParenStop <> "" Then strMark = Regex.Replace("" & strMark, strMatchingParenStop & "$", "")
            If GetWordWithHyphen.Contains(strMark) = False Then
                GetWordWithHyphen.Add(strMark)
            End If
        Next
    End Function

    Public Shared Function GetSignListFromDocTextC(strText As String, objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, blnGetFlg As Boolean, oWin As Microsoft.Office.Interop.Word.Window, rbn As rbnCW, Optional lstAcceptWord As List(Of String) = Nothing)
        Dim lstSignWord As New List(Of clsPatStory_Common_CW_BL.SignWord)
        ' When clsAILink.AI_PreCheck is True, the method returns an empty list without sampling
        ' the text.
        If clsAILink.AI_PreCheck Then
            Return lstSignWord
        End If
        ' Sampling is limited to WORD_TYPE.WithSignOnly. Each original text of a sampled word is
        ' passed to AddSignWord along with the word's sign and the text's TypeWord, so one word
        ' can add several entries.
        Dim lstSampledWord As List(Of SampledWord) = GetWordsFromDocText(strText, objCWInfo, WORD_TYPE.WithSignOnly, blnGetFlg, oWin, rbn, , lstAcceptWord)
        For Each oSampledWord As SampledWord In lstSampledWord
            For Each oSampledOriginalText As SampledOriginalText In oSampledWord.OriginalTextList
                AddSignWord(lstSignWord, oSampledWord.Word, oSampledOriginalText.Text, oSampledWord.Sign, oSampledOriginalText.TypeWord)
            Next
        Next
        Return lstSignWord
    End Function

End Class

' Parses free text of sign-and-name pairs into a list of sign entries, and holds the settings,
' file paths and warnings of a document check. In ListSignData, GetSignData clears and refills
' m_lstSignData and m_lstSignName_Org from one block of text. Each entry records the one-based
' pair number and either a usable sign or an error message. RepeatedSignText reads only the
' entries GetSignData left, so it gives a result only after that call. DataCheck keeps which
' documents to check, their file paths and a shared warning list, from which CheckFileName and the
' two Exist… properties derive their values.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.IO
Imports Ionic.Zip

Partial Public Class clsPatStory_DocCommon_CW

    '符号データのリスト
    Partial Public Class ListSignData

        ''' <summary>
        ''' Returns every sign held by two or more non-error entries, each once, in the order it
        ''' first appears, joined with "、". For signs 1, 2, 1, 3, 2 the result is "1、2"; with no
        ''' repeats it is "".
        ''' </summary>
        Public Function RepeatedSignText() As String
            Dim i As Integer
            Dim lstSign As New List(Of String)

            Dim strSignList As String = ""
            For i = 0 To m_lstSignData.Count - 1
                Dim sd As SignData = m_lstSignData(i)
                If sd.Err = False Then
                    ' Error entries are left out on both sides of the comparison, and the Equals
                    ' test excludes sd from its own search, so only a second entry with the same
                    ' Sign counts.
                    If m_lstSignData.Exists(Function(x) x.Err = False AndAlso x.Sign = sd.Sign AndAlso x.Equals(sd) = False) Then
                        If lstSign.Exists(Function(x) x = sd.Sign) = False Then
                            lstSign.Add(sd.Sign)
                        End If
                    End If
                End If
            Next
            ' Joins the collected signs, putting the separator before every sign except the first.
            For i = 0 To lstSign.Count - 1
                If strSignList <> "" Then
                    strSignList += "、"
                End If
                strSignList += lstSign(i)
            Next

            Return strSignList
        End Function

        ''' <summary>
        ''' セルの値から符号の配列データを取得する
        ''' </summary>
        ''' <param name="strSignText">[in](書式つき)</param>
        ''' <param name="strSepEachSigns">[in]符号単位の区切り文字</param>
        ''' <param name="strSepSignName">[in]符号と名称の区切り文字（名称を使用しない場合 ""）</param>
        ''' <param name="blnConvertToWideChar">[in]変換対象を半角文字のみにする場合 False（書式なしで格納）</param>
        Private Sub GetSignData(ByVal strSignText As String, _
                                ByVal strSepEachSigns As String, _
                                ByVal strSepSignName As String, _
                                ByVal blnConvertToWideChar As Boolean)
            Dim strOneSign As String
            Dim range As String()
            Dim rangeSectionSign As String()
            Dim blnNecessarySpecialAdjust As Boolean
            Dim strSignStem As String = ""

            Dim intRncFrNum As Integer = 0
            Dim intRncToNum As Integer = 0
            Dim rncAlp As String = ""
            Dim inti As Integer, intj As Integer, intk As Integer
            Dim kk As Integer
            Dim blnIsWideChar As Boolean = blnConvertToWideChar
            Dim blnIsRange As Boolean
            Dim blnIsNumRange As Boolean

            Dim numMatchCol As MatchCollection
            Dim matchXXX As Match
            Dim strTmp As String

            ' Both lists are cleared first, so an early exit leaves them empty. That happens when
            ' strSepEachSigns is "", when strSepSignName is "", or when PrepareText returns "".
            ' The rest normalises the text, cuts it into sign/name pairs, and expands each pair's
            ' sign list into one SignData per sign.
            m_lstSignData.Clear()
            m_lstSignName_Org.Clear()

            ''↓2011/04/21 符号以外の記号も受け入れる
            If strSepEachSigns <> "" Then
                If strSepSignName = "" Then
                    Exit Sub
                End If
                ' PrepareText runs first, and the empty check applies to its output, not to the
                ' raw cell text.
                strSignText = PrepareText(strSignText, False)
                If strSignText = "" Then
                    Exit Sub
                End If
                '以及/或者/或是/或/和 を 、 に変換
                strSignText = Regex.Replace("" & strSignText, "(以及|或者|或是|或|和)", "、")

                ' Spaces and ideographic spaces next to the separator marks are removed on both
                ' sides, so "1 、 2" becomes "1、2" before the pair pattern runs.
                strSignText = Regex.Replace("" & strSignText, "[ \u3000]+([,、，・～]|[…])", "$1")
                strSignText = Regex.Replace("" & strSignText, "([,、，・～]|[…])[ \u3000]+", "$1")
                ' Both separators are used here as regex patterns, and runs of them collapse to
                ' one. For example, "、、" becomes "、" when "、" is the each-sign separator, so no
                ' empty pair is produced between them.
                strSignText = Regex.Replace("" & strSignText, "(" & strSepEachSigns & ")+", strSepEachSigns)
                strSignText = Regex.Replace("" & strSignText, "(" & strSepSignName & ")+", strSepSignName)

                ''【番号】を取り除く
                strSignText = Regex.Replace("" & strSignText, "【\d+】\s*", "")

                ''終端のEach符号を追加
                strSignText = strSignText & strSepEachSigns

                ' The each-sign separator appended just above lets the last pair match as well,
                ' because the pair pattern below must end in that separator. Its lazy parts make
                ' each match stop at the first sign/name separator and the first each-sign
                ' separator after it.
                Dim strAttachChar As String = "[\u3000 \t]"

                '符号と名称のペア
                'ex. (…|.)*?、(.)*?・,
                Dim strEachSignAndNamePair As String = _
                    "((" & strAttachChar & "|.)*?" & strSepSignName & "(" & strAttachChar & "|.)*?)" _
                    & strSepEachSigns


                ''いずれの符号と名称のペアと一致するか？をforで順番に回す
                numMatchCol = Regex.Matches("" & strSignText, strEachSignAndNamePair)
                ' kk + 1 is the line number shown in messages. It advances at the bottom of the
                ' loop body, and before a pair with a bad name is skipped.
                kk = 0
                ' Each match is one pair. blnStop marks that this pair has already produced an
                ' error or cut its sign list short; it then keeps the pair out of
                ' m_lstSignName_Org.
                For Each matchXXX In numMatchCol
                    Dim blnStop As Boolean = False

                    'ex. (…|.)*?、(.)*?
                    Dim sgntmp As String = matchXXX.Groups(1).Value
                    ' A trailing run of "・" plus spaces is removed from the pair text before the
                    ' split.
                    sgntmp = Regex.Replace("" & sgntmp, "・+\s*$", "")

                    ' A pair that is empty after that trim is skipped without advancing kk, so the
                    ' line numbers in later messages do not count it.
                    If sgntmp = "" Then
                        Continue For
                    End If

                    ' Split here is literal, not a regex. Only the first two pieces are read, so
                    ' in "1：A：B" the name is just "A". With no separator in the pair, an error
                    ' entry is added and the whole sign list is skipped.
                    Dim splsgntmp() As String = Split(sgntmp, strSepSignName)
                    If splsgntmp.Length < 2 Then
                        m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号和说明之间用空格分开。", CStr(kk + 1)), sgntmp))
                        blnStop = True
                    End If

                    If blnStop = False Then
                        '名称を取得（名称は意味ないので、置換したりする）
                        'ex. 1.・第1***ユニット、
                        '01･第1***ユニット、
                        '(1)・第1***ユニット、
                        '1・第1電源ユニット
                        '(9)認証装置

                        Dim strSignListWithKakkoSignleName As String = Trim(splsgntmp(0))

                        Dim strSignList As String = strSignListWithKakkoSignleName
                        ' The bracket rewrite runs only when open and close brackets balance and
                        ' at least one exists. "(1)(2)" loses its outer brackets to become "1)(2",
                        ' then every inner bracket becomes "，". The empty pieces that leaves after
                        ' the split below fail the non-empty test and add nothing.
                        Dim rncon As Integer = Regex.Matches("" & strSignList, "[\(（]").Count
                        Dim rncoff As Integer = Regex.Matches("" & strSignList, "[\)）]").Count

                        ''if （）の数が一致する場合

                        If rncon = rncoff AndAlso rncon > 0 Then
                            ''（）内の先頭の符号「（」「）」など、（、）付きの符号を削除
                            strSignList = Regex.Replace("" & strSignList, "^\s*[\(\)（）]+", "")
                            ''（）内の末尾の符号「（」「）」など、（、）付きの符号を削除
                            strSignList = Regex.Replace("" & strSignList, "[\(\)（）]+\s*$", "")
                            ''（）を使った列挙の場合は、（）を削除することで対応する
                            strSignList = Regex.Replace("" & strSignList, "[\(\)（）]", "，")
                            '                               ↑（）の区切りを　，　に置き換え
                        End If


                        Dim strSignName As String = Trim(splsgntmp(1))

                        ' A name whose first character is not kana, a CJK ideograph or a Latin
                        ' letter, or that starts with "・", is rejected. For example, "12 ユニット"
                        ' fails because it starts with digits. The pair gets an error entry and
                        ' none of its signs are stored.
                        If Regex.IsMatch("" & strSignName, "^([^\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}A-Za-zＡ-Ｚａ-ｚ]|・)+") Then
                            m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号和说明之间用空格分开。", CStr(kk + 1)), sgntmp))
                            kk += 1
                            Continue For
                        End If

                        ' The pair is kept with the sign text as typed, brackets included. It is
                        ' added to m_lstSignName_Org only at the end, and only if no piece of the
                        ' pair stopped it.
                        Dim kvpSignName As New KeyValuePair(Of String, String)(strSignListWithKakkoSignleName, strSignName)

                        '，・ を 、 に統一する
                        strSignList = Replace(strSignList, "，", "、", 1, -1, CompareMethod.Text)
                        ' After "，" and "・" are turned into "、", every sign piece is separated by
                        ' the same mark, and the split just below yields one piece per sign or per
                        ' range.
                        strSignList = Replace(strSignList, "・", "、", 1, -1, CompareMethod.Text)

                        ''↓↓2011/04/21 追加 ~で区切ったときに、最後の符号の文字が次から始まらない問題 
                        ''↓ 
                        ''対象データ:
                        ''12～2：第1の蓋部
                        ''　　　　※強度に任す
                        ''　　　　※底部連続成形
                        ''　　　　※角部
                        ''　　　　　　　　　　※最後の符号は最初の12の2で設定されているが、2：第1の蓋部から参照できない 

                        ''分割
                        range = Split(strSignList, "、", -1, CompareMethod.Text)

                        ' The range state is reset for each piece so that no From/To values or
                        ' stem carry over from the previous piece.
                        For i As Integer = 0 To range.Length - 1
                            blnIsRange = False
                            blnIsNumRange = False
                            intRncFrNum = 0
                            intRncToNum = 0
                            strSignStem = ""

                            strOneSign = clsUtil_CW.ConvNarrowChar(range(i))

                            Dim myArrCnt As Integer = 1
                            ' "到" is treated like "～" when a range is detected and split.
                            ' strOneSign itself still holds the original text.
                            strTmp = Regex.Replace("" & strOneSign, "[到]", "～")
                            If strOneSign <> "" Then

                                ''～が半角 or 全であることを前提とする
                                Dim aaa As Boolean
                                ' Branch for a piece written as a range. The branches below test
                                ' the From/To parts in order, and each failure sets blnStop.
                                ' myArrCnt then picks which parts are still stored as plain signs:
                                ' 1 keeps both, 0 keeps only From, and -1 keeps none.
                                If InStr(strTmp, "～", CompareMethod.Text) > 0 Then

                                    rangeSectionSign = Split(strTmp, "～", -1, CompareMethod.Text)

                                    'FromToを認識する
                                    If rangeSectionSign.Length > 1 AndAlso _
                                        Regex.IsMatch("" & strOneSign, "^" & Regex.Escape(rangeSectionSign(0) & "从")) Then
                                        aaa = True
                                    Else
                                        aaa = False
                                    End If

                                    ' When the piece starts with its From part followed by "从",
                                    ' this flag is set. Most range errors then add no message, and
                                    ' only the From part is stored (myArrCnt 0).
                                    blnNecessarySpecialAdjust = aaa

                                    'Fromに全角が入っていたら、Toでは変換する
                                    Dim range2() As String = Split(range(i), "～", -1, CompareMethod.Text)
                                    Dim bbb As Boolean
                                    If blnConvertToWideChar = False AndAlso clsUtil_CW.IsHankaku(range2(0)) = True Then
                                        bbb = False
                                    Else
                                        bbb = True
                                    End If

                                    blnIsWideChar = bbb

                                    ' Three or more parts, as in "A～B～C", count as a malformed
                                    ' range. With the default myArrCnt the first two parts are
                                    ' still stored as plain signs.
                                    If rangeSectionSign.Length <> 2 Then
                                        If blnStop = False Then
                                            blnStop = True
                                            If blnNecessarySpecialAdjust = False Then
                                                m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。", CStr(kk + 1)), sgntmp))
                                                'RangeSectionSign配列に複数のデータが入っているので、それを分割したものを入れる
                                                If rangeSectionSign.Length < 2 Then
                                                    myArrCnt = rangeSectionSign.Length - 1
                                                End If
                                            Else
                                                myArrCnt = 0
                                            End If
                                        End If

                                    'From/Toのどちらかが空、または数字と数字以外の組み合わせの場合
                                    ElseIf rangeSectionSign(0) = "" OrElse rangeSectionSign(1) = "" _
                                    OrElse (Regex.IsMatch("" & rangeSectionSign(0), "^\d+$") = True AndAlso Regex.IsMatch("" & rangeSectionSign(1), "[^\d]") = True) _
                                    OrElse (Regex.IsMatch("" & rangeSectionSign(1), "^\d+$") = True AndAlso Regex.IsMatch("" & rangeSectionSign(0), "[^\d]") = True) Then
                                        ' This branch handles an empty From or To, as in "～3", and
                                        ' a digits-only part paired with a part that has
                                        ' non-digits, as in "1～A". Without the flag, both
                                        ' non-empty parts are kept after the error.
                                        If blnStop = False Then
                                            blnStop = True
                                            If blnNecessarySpecialAdjust = False Then
                                                m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。", CStr(kk + 1)), sgntmp))
                                            Else
                                                myArrCnt = 0
                                            End If
                                        End If

                                    '英数字以外の文字が含まれている場合
                                    ElseIf Regex.IsMatch("" & rangeSectionSign(0), "[^a-zA-Z_0-9\-_'’Α-Ωα-ω]") = True _
                                                                                    OrElse Regex.IsMatch("" & rangeSectionSign(1), "[^a-zA-Z_0-9\-_'’Α-Ωα-ω]") = True Then
                                        ' This branch handles any character outside letters,
                                        ' digits, "_", "-", apostrophes and Greek letters. If From
                                        ' has such a character, nothing is stored and the error is
                                        ' always reported. If only To does, From alone is kept and
                                        ' the error is reported unless the flag is set.
                                        If blnStop = False Then
                                            blnStop = True
                                            Dim isBBB As Boolean = False
                                            If Regex.IsMatch("" & rangeSectionSign(0), "[^a-zA-Z_0-9\-_'’Α-Ωα-ω]") = True Then
                                                isBBB = True
                                                myArrCnt = -1 'アルファベット + なんかの記号 「〇～」 の場合は配列追加をしない
                                            Else
                                                'アルファベット + 数字のデータは「2017年」などのデータのとして一文を認識するときがあるので、エラーとしない
                                                If blnNecessarySpecialAdjust = False Then
                                                    isBBB = True
                                                End If
                                                myArrCnt = 0
                                            End If
                                            If isBBB = True Then
                                                m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）的符号用英文和数字。", CStr(kk + 1)), sgntmp))
                                            End If
                                        End If
                                    ElseIf Len(rangeSectionSign(0)) = 1 AndAlso Len(rangeSectionSign(1)) = 1 _
                                    AndAlso IsSameSignCharType(rangeSectionSign(0), rangeSectionSign(1)) = False Then
                                        ' Two single characters of different kinds, such as a
                                        ' Latin and a Greek letter, cannot form a range. Same-kind
                                        ' single characters fall through to the character
                                        ' expansion further down.
                                        If blnStop = False Then
                                            blnStop = True
                                            If blnNecessarySpecialAdjust = False Then
                                                m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。", CStr(kk + 1)), sgntmp))
                                            Else
                                                myArrCnt = 0
                                            End If
                                        End If
                                    ElseIf Len(rangeSectionSign(1)) > 1 Then
                                        'FromとToの前半が一致している場合
                                        For intj = 0 To Len(rangeSectionSign(0)) - 1
                                            ' The loop tries ever longer common prefixes of From
                                            ' and To. For "A1～A12": with the prefix "", From's
                                            ' remainder "A1" is not all digits. With the prefix
                                            ' "A", the remainders "1" and "12" parse, so the stem
                                            ' is "A" and the range is numeric.
                                            strSignStem = Left(rangeSectionSign(0), intj)
                                            If Left(rangeSectionSign(1), intj) = strSignStem Then
                                                If Len(rangeSectionSign(0)) = Len(rangeSectionSign(1)) Then
                                                    'A1～A2などの符号の場合、最後の一文字しか違わないので、
                                                    '数字が１UP以降であることをチェック
                                                    If intj = Len(rangeSectionSign(0)) - 1 Then
                                                        ' This applies only when From and To have the same
                                                        ' length and differ just in their last character. A
                                                        ' True result marks the range valid for the
                                                        ' character expansion, not the numeric one.
                                                        If ReratedSubScript(Right(rangeSectionSign(0), 1), Right(rangeSectionSign(1), 1)) = True Then
                                                            'A1～A2 は正常とする
                                                            blnIsRange = True
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                                matchXXX = Regex.Match("" & Mid(rangeSectionSign(0), intj + 1), "^\d+$")
                                                If matchXXX.Success = True Then
                                                    strTmp = clsUtil_CW.ConvNarrowChar(matchXXX.Value)
                                                    If Integer.TryParse(strTmp, intRncFrNum) = True Then
                                                        matchXXX = Regex.Match("" & Mid(rangeSectionSign(1), intj + 1), "^\d+$")
                                                        If matchXXX.Success = True Then
                                                            rncAlp = clsUtil_CW.ConvNarrowChar(matchXXX.Value)
                                                            If Integer.TryParse(rncAlp, intRncToNum) = True Then
                                                                ' To must exceed From by 1 to 19. "10～12" expands,
                                                                ' but "1～25" fails, because 25 is not below 1 + 20,
                                                                ' and it becomes a range error.
                                                                If intRncFrNum < intRncToNum AndAlso intRncToNum < intRncFrNum + 20 Then
                                                                    blnIsRange = True
                                                                    blnIsNumRange = True
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        Next intj

                                        ' No prefix produced a valid range, so the piece is an
                                        ' error. Its parts are still stored as plain signs below.
                                        If blnIsRange = False AndAlso blnStop = False Then
                                            blnStop = True
                                            m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。", CStr(kk + 1)), sgntmp))
                                        End If
                                    End If

                                    If blnStop = False Then
                                        If blnIsNumRange = True Then
                                            'A1A～A7、A1～A7のA部分をfrストリングにはる
                                            For intj = intRncFrNum To intRncToNum
                                                ' Numbers come from the parsed integers, so leading
                                                ' zeros are dropped. "A01～A03" yields A1, A2 and A3.
                                                m_lstSignData.Add(New SignData(kk + 1, False, strSignStem & intj.ToString(), strSignName))
                                            Next

                                        ElseIf blnNecessarySpecialAdjust = True AndAlso Len(rangeSectionSign(0)) <> Len(rangeSectionSign(1)) Then
                                            ' With the flag set and From and To of different
                                            ' lengths, the range is not expanded, and only From is
                                            ' stored.
                                            blnStop = True
                                            myArrCnt = 0
                                        Else
                                            'A～C、(1)～(4)などを展開
                                            Dim rncPrev As String
                                            ' Everything but the last character of From is kept,
                                            ' and that last character steps through its Asc codes
                                            ' up to To's. "A～C" yields A, B and C, and "AB～C"
                                            ' yields AB and AC.
                                            rncPrev = Left(rangeSectionSign(0), Len(rangeSectionSign(0)) - 1)

                                            Dim abvn As Integer = Asc(Right(rangeSectionSign(0), 1))
                                            Dim abvnx As Integer = Asc(Right(rangeSectionSign(1), 1))

                                            ' For a reversed range such as "C～A", the loop below
                                            ' runs zero times. The error set here leads to C and A
                                            ' being stored as plain signs.
                                            If abvnx < abvn Then
                                                blnStop = True
                                                m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）符号的范围（～的部分）的设定不正确。", CStr(kk + 1)), sgntmp))
                                            End If

                                            For inti = abvn To abvnx
                                                m_lstSignData.Add(New SignData(kk + 1, False, rncPrev & Chr(inti).ToString(), strSignName))
                                            Next inti
                                        End If
                                    End If

                                    If blnStop = True Then
                                        ' For a stopped range, the parts chosen by myArrCnt are
                                        ' stored as valid signs, skipping empty ones. The Exit For
                                        ' that follows drops every later piece of this pair.
                                        For intk = 0 To myArrCnt
                                            If rangeSectionSign(intk) <> "" Then
                                                m_lstSignData.Add(New SignData(kk + 1, False, rangeSectionSign(intk), strSignName))
                                            End If
                                        Next intk
                                        Exit For
                                    End If
                                Else
                                    ' A piece with no range mark is checked against the same
                                    ' character set as the ranges. Only the first failure adds a
                                    ' message. Later pieces in the pair are still processed and
                                    ' stored if they are valid.
                                    If Regex.IsMatch("" & strOneSign, "[^a-zA-Z_0-9\-_'’Α-Ωα-ω]") Then
                                        If blnStop = False Then
                                            m_lstSignData.Add(New SignData(kk + 1, True, clsUtil_CW.GetStringFormat("（{0}行目）的符号用英文和数字。", CStr(kk + 1)), sgntmp))
                                            blnStop = True
                                        End If
                                    Else
                                        ' The piece is stored as it was split, before narrowing,
                                        ' even though the check above ran on the narrowed text.
                                        m_lstSignData.Add(New SignData(kk + 1, False, range(i), strSignName))
                                    End If
                                End If
                            End If
                        Next

                        ' The pair reaches m_lstSignName_Org only when none of its pieces stopped
                        ' it.
                        If blnStop = False Then
                            m_lstSignName_Org.Add(kvpSignName)
                        End If
                    End If

                    kk += 1
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when both characters get the same kind and that kind is not Unknown,
        ''' so two unrecognised characters never match.
        ''' </summary>
        Private Function IsSameSignCharType(ByVal str1 As String, ByVal str2 As String) As Boolean
            Dim st1 As SIGN_CHAR_TYPE
            Dim st2 As SIGN_CHAR_TYPE
            st1 = GetSignCharType(str1)
            st2 = GetSignCharType(str2)

            If st1 = SIGN_CHAR_TYPE.Unknown OrElse st1 <> st2 Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Classifies a string by its single character: a digit, a half- or full-width Latin
        ''' letter, or a Greek letter. Any string of another length, or any other character, gives
        ''' Unknown.
        ''' </summary>
        Private Function GetSignCharType(ByVal strChar As String) As SIGN_CHAR_TYPE

            ' Concatenating with "" turns Nothing into "", which then falls through to Unknown.
            strChar = "" & strChar

            ' In .NET, \d matches any Unicode decimal digit, so full-width digits also count as
            ' Numeric.
            If Regex.IsMatch("" & strChar, "^\d$") Then
                Return SIGN_CHAR_TYPE.Numeric
            ElseIf Regex.IsMatch("" & strChar, "^[A-Za-zＡ-Ｚａ-ｚ]$") Then
                Return SIGN_CHAR_TYPE.AlphaBet
            ElseIf Regex.IsMatch("" & strChar, "^[Α-Ωα-ω]$") Then
                Return SIGN_CHAR_TYPE.Greek
            End If

            Return SIGN_CHAR_TYPE.Unknown

        End Function

    End Class

    '発明の名称レポートのデータチェック
    Partial Public Class DataCheck

        'エラー/警告リスト 
        Private m_lstWarn As List(Of DataCheckWarn) = New List(Of DataCheckWarn)

        ''' <summary>
        ''' Every document kind is selected by default. CheckDocs reads these flags.
        ''' </summary>
        Private m_blnCheckApplication As Boolean = True
        Private m_blnCheckSpecification As Boolean = True
        Private m_blnCheckClaim As Boolean = True
        Private m_blnCheckSummary As Boolean = True
        Private m_blnCheckFigure As Boolean = True

        ''' <summary>
        ''' Set only by the constructor and exposed read-only, so it stays fixed for the object's
        ''' lifetime.
        ''' </summary>
        Private m_blnIsTokkyo As Boolean = True

        'チェック対象ファイル
        Private m_strCheckFileName_Application As String = ""
        Private m_strCheckFileName_Specification As String = ""
        Private m_strCheckFileName_Claim As String = ""
        Private m_strCheckFileName_Summary As String = ""
        Private m_strCheckFileName_Figure As String = ""

        Private m_strComment As String = ""

        Public Sub New(Optional ByVal blnIsTokkyo As Boolean = True)
            m_blnIsTokkyo = blnIsTokkyo
        End Sub

        ''' <summary>
        ''' エラー/警告リスト
        ''' </summary>
        Public ReadOnly Property WarnList() As List(Of DataCheckWarn)
            Get
                ' The list itself is returned, not a copy. Warnings a caller adds change what
                ' CheckFileName and the Exist… properties report.
                Return m_lstWarn
            End Get
        End Property

        Public ReadOnly Property IsTokkyo() As Boolean
            Get
                Return m_blnIsTokkyo
            End Get
        End Property

        ''' <summary>
        ''' 出願のチェック
        ''' </summary>
        Public Property CheckApplication() As Boolean
            Get
                Return m_blnCheckApplication
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckApplication = value
            End Set
        End Property


        ''' <summary>
        ''' 説明書のチェック
        ''' </summary>
        Public Property CheckSpecification() As Boolean
            Get
                Return m_blnCheckSpecification
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckSpecification = value
            End Set
        End Property

        ''' <summary>
        ''' 請求の範囲のチェック
        ''' </summary>
        Public Property CheckClaim() As Boolean
            Get
                Return m_blnCheckClaim
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckClaim = value
            End Set
        End Property

        ''' <summary>
        ''' 要約書のチェック
        ''' </summary>
        Public Property CheckSummary() As Boolean
            Get
                Return m_blnCheckSummary
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckSummary = value
            End Set
        End Property

        ''' <summary>
        ''' 図面のチェック
        ''' </summary>
        Public Property CheckFigure() As Boolean
            Get
                Return m_blnCheckFigure
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckFigure = value
            End Set
        End Property

        ''' <summary>
        ''' チェックファイル（出願）
        ''' </summary>
        Public Property CheckFileName_Application() As String
            Get
                Return m_strCheckFileName_Application
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Application = value
            End Set
        End Property

        ''' <summary>
        ''' チェックファイル（説明書）
        ''' </summary>
        Public Property CheckFileName_Specification() As String
            Get
                Return m_strCheckFileName_Specification
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Specification = value
            End Set
        End Property

        ''' <summary>
        ''' チェックファイル（請求の範囲）
        ''' </summary>
        Public Property CheckFileName_Claim() As String
            Get
                Return m_strCheckFileName_Claim
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Claim = value
            End Set
        End Property

        ''' <summary>
        ''' チェックファイル（要約書）
        ''' </summary>
        Public Property CheckFileName_Summary() As String
            Get
                Return m_strCheckFileName_Summary
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Summary = value
            End Set
        End Property

        ''' <summary>
        ''' チェックファイル（図面）
        ''' </summary>
        Public Property CheckFileName_Figure() As String
            Get
                Return m_strCheckFileName_Figure
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Figure = value
            End Set
        End Property

        ''' <summary>
        ''' チェックファイル名
        ''' </summary>
        Public ReadOnly Property CheckFileName() As String
            Get
                ' The file names are gathered in a fixed order: specification, claim, summary,
                ' application, figure. The first name left after filtering is the one shown.
                Dim lst As New List(Of String)

                lst.Add(m_strCheckFileName_Specification)
                lst.Add(m_strCheckFileName_Claim)
                lst.Add(m_strCheckFileName_Summary)
                lst.Add(m_strCheckFileName_Application)
                lst.Add(m_strCheckFileName_Figure)

                ' Empty names are dropped, as are names matching the FileName of any warning, and
                ' duplicates are removed. For example, with the specification "x\a.txt", the claim
                ' "b.txt" and a warning on "b.txt", only "x\a.txt" remains.
                lst = lst.Where(Function(fn) fn <> "" AndAlso Not m_lstWarn.Exists(Function(warn) warn.FileName = fn)).Distinct().ToList()

                If lst.Count = 0 Then
                    Return ""
                End If

                ' Only the file part of the path is shown. The "・他" suffix is added when more than
                ' one name remains, so two remaining files give "a.txt・他".
                Dim str As String = System.IO.Path.GetFileName(lst(0))
                If lst.Count > 1 Then
                    str += "・他"
                End If

                Return str
            End Get
        End Property

        Public ReadOnly Property CheckDocs() As String
            Get
                ' Each selected document adds "・" plus its label, in the order application,
                ' specification, claim, summary, figure.
                Dim str As String = ""
                If m_blnCheckApplication = True Then
                    str += "・申请书"
                End If
                If m_blnCheckSpecification = True Then
                    str += "・说明书"
                End If
                If m_blnCheckClaim = True Then
                    str += "・权利要求书"
                End If
                If m_blnCheckSummary = True Then
                    str += "・摘要"
                End If
                If m_blnCheckFigure = True Then
                    str += "・附图"
                End If

                If str <> "" Then
                    ' Mid from position 2 drops the leading "・", so only separators between labels
                    ' remain. With nothing selected the result stays "".
                    str = Mid(str, 2)
                End If

                Return str
            End Get
        End Property

        Public Property Comment() As String
            Get
                Return m_strComment
            End Get
            Set(ByVal value As String)
                m_strComment = value
            End Set
        End Property

        Public ReadOnly Property ExistTokkyoJitsuyoWord() As EXIST_TOKKYO_JITSUYO_WORD
            Get
                Dim existTokkyo As Boolean = False
                Dim existJitsuyo As Boolean = False
                Dim ret As EXIST_TOKKYO_JITSUYO_WORD = EXIST_TOKKYO_JITSUYO_WORD.None

                ' Only entries with Warn set are counted. IsTokkyo_PCT True counts on one side and
                ' False on the other, and the loop stops once both sides have been seen.
                For Each w As DataCheckWarn In m_lstWarn.Where(Function(warn) warn.Warn)
                    If w.IsTokkyo_PCT Then
                        existTokkyo = True
                    Else
                        existJitsuyo = True
                    End If

                    If existTokkyo AndAlso existJitsuyo Then
                        Exit For
                    End If
                Next

                ' Both sides seen gives Mixed, one side gives that side's value, and no counted
                ' warnings gives None.
                If existTokkyo AndAlso existJitsuyo Then
                    ret = EXIST_TOKKYO_JITSUYO_WORD.Mixed
                ElseIf existTokkyo Then
                    ret = EXIST_TOKKYO_JITSUYO_WORD.TokkyoOnly
                ElseIf existJitsuyo Then
                    ret = EXIST_TOKKYO_JITSUYO_WORD.JitsuyoOnly
                End If

                Return ret
            End Get
        End Property

        Public ReadOnly Property ExistDomesticPCTWord() As EXIST_DOMESTIC_PCT_WORD
            Get
                Dim existDomestic As Boolean = False
                Dim existPCT As Boolean = False
                Dim ret As EXIST_DOMESTIC_PCT_WORD = EXIST_DOMESTIC_PCT_WORD.None

                ' This reads the same IsTokkyo_PCT flag as ExistTokkyoJitsuyoWord. Its result is
                ' Mixed, one-sided or None in exactly the same cases.
                For Each w As DataCheckWarn In m_lstWarn.Where(Function(warn) warn.Warn)
                    If w.IsTokkyo_PCT Then
                        existPCT = True
                    Else
                        existDomestic = True
                    End If

                    If existPCT AndAlso existDomestic Then
                        Exit For
                    End If
                Next

                If existPCT AndAlso existDomestic Then
                    ret = EXIST_DOMESTIC_PCT_WORD.Mixed
                ElseIf existPCT Then
                    ret = EXIST_DOMESTIC_PCT_WORD.PCTOnly
                ElseIf existDomestic Then
                    ret = EXIST_DOMESTIC_PCT_WORD.DomesticOnly
                End If

                Return ret
            End Get
        End Property

    End Class

End Class

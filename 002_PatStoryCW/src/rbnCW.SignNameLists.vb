' Keeps two ordered lists of string pairs inside the rbnCW ribbon class, together with routines
' that update them or use them to change caller-owned name lists against a piece of text.
' m_lstSignNameInfo pairs a sign string with a name. m_lstReplaceWord pairs a name with another
' name that stands in for it, or with an empty string when there is none. Every text test escapes
' its pattern with Regex.Escape, so it is a literal substring search. Each method catches and
' discards any exception, so a failure part-way leaves its lists as far as they had been changed.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Text.RegularExpressions


Partial Public Class rbnCW
    Inherits RibbonBase

    Partial Public Class SignNameInfo2
        ''' <summary>
        ''' （実際の）符号名情報一覧。他のメンバーから参照される可能性がある。
        ''' （实际的）附图标记名称信息一览。该项目可能会被其他成员所访问。
        ''' Key is the sign string and Value the name, in the order subSignNameAdd2 stores them.
        ''' subNameReflect looks for the name followed directly by the sign string.
        ''' </summary>
        ''' <remarks></remarks>
        Public m_lstSignNameInfo As New List(Of KeyValuePair(Of String, String))
        ''' <summary>
        ''' Key is a name and Value the name that takes its place in subSignNameDel and subNameDel;
        ''' an empty Value, as subSignNameCompADD adds, means no replacement.
        ''' </summary>
        Public m_lstReplaceWord As New List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' Builds a fresh list, in the original order, of pairs whose Value is not empty and where
        ''' one string contains the other: ("Sato", "Sato Jr") is kept and ("Sato", "Ito") dropped.
        ''' InStr returns 1 for an empty search string, so an empty Key with a non-empty Value is
        ''' kept too.
        ''' </summary>
        Public ReadOnly Property GetlstReplaceSignName() As List(Of KeyValuePair(Of String, String))
            Get
                Dim lstRet As New List(Of KeyValuePair(Of String, String))
                Dim kvp As KeyValuePair(Of String, String)
                Dim blnSign As Boolean
                For Each kvp In m_lstReplaceWord
                    If kvp.Value <> "" Then
                        blnSign = False
                        If InStr(kvp.Value, kvp.Key) > 0 Then
                            blnSign = True
                        End If
                        If blnSign = False AndAlso InStr(kvp.Key, kvp.Value) > 0 Then
                            blnSign = True
                        End If
                        If blnSign = True Then
                            lstRet.Add(kvp)
                        End If
                    End If
                Next
                Return lstRet
            End Get
        End Property

        '置き換え後氏名のリスト（lstSignNameCopy）の氏名がlstSignNamePairにない時、
        'ReplaceWord（m_lstReplaceWord）の右辺値にその氏名があった場合、左辺値を反映し、
        'なかった場合、その氏名を反映する。
        Public Sub subSignNameCompADD(lstSignNamePair As List(Of KeyValuePair(Of String, String)), lstSignNameCopy As List(Of KeyValuePair(Of String, String)))
            Try
                ' A copy pair that lstSignNamePair already holds with the same Key and Value is
                ' skipped. Otherwise, an entry in m_lstReplaceWord whose Value is that name is
                ' replaced by (its Key, "") at the end of the list; when no entry has the name as
                ' Value or Key, (name, "") is appended. Example: with ("Sato", "Suzuki") listed, a
                ' copy pair ("1", "Suzuki") leaves ("Sato", ""). A failed Find returns a default
                ' pair whose Value is Nothing.
                For Each kvp As KeyValuePair(Of String, String) In lstSignNameCopy
                    If kvp.Key = "" AndAlso kvp.Value = "" Then
                        Continue For
                    End If
                    'lstSignNamePairにある場合は何もしない
                    Dim kvp2 As KeyValuePair(Of String, String) = lstSignNamePair.Find(Function(x) x.Key = kvp.Key AndAlso x.Value = kvp.Value)
                    If kvp2.Value Is Nothing Then
                        'lstSignNamePairにない場合、置き換え後氏名がある場合
                        Dim kvp3 As KeyValuePair(Of String, String) = m_lstReplaceWord.Find(Function(x) x.Value = kvp.Value)
                        If kvp3.Value Is Nothing Then
                            Dim kvp4 As KeyValuePair(Of String, String) = m_lstReplaceWord.Find(Function(x) x.Key = kvp.Value)
                            If kvp4.Value Is Nothing Then
                                m_lstReplaceWord.Add(New KeyValuePair(Of String, String)(kvp.Value, ""))
                            End If
                        Else
                            ' Remove drops the first pair equal in Key and Value to kvp3, which is
                            ' the entry Find returned, because Find also stops at the first match.
                            m_lstReplaceWord.Add(New KeyValuePair(Of String, String)(kvp3.Key, ""))
                            m_lstReplaceWord.Remove(kvp3)
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        'lstAddと同じ組がReplaceWord（m_lstReplaceWord）にある場合、それを削除する。
        Public Sub subReplaceCompDEL(lstAdd As List(Of KeyValuePair(Of String, String)))
            Try
                ' Each pair of lstAdd removes only the first equal entry, so duplicates keep their
                ' other copies.
                For Each kvp As KeyValuePair(Of String, String) In lstAdd
                    Dim kvp2 As KeyValuePair(Of String, String) = m_lstReplaceWord.Find(Function(x) x.Key = kvp.Key AndAlso x.Value = kvp.Value)
                    If kvp2.Value IsNot Nothing Then
                        m_lstReplaceWord.Remove(kvp2)
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        Public Sub subSignNameInfoDEL(kvp As KeyValuePair(Of String, String))
            'サインファイル情報(名前と差し込む文字列)
            'に名前があればそれを削除する
            Try
                ' When nothing matches, Find yields a pair of Nothing, which equals no entry that
                ' the add methods store, since both skip an empty name.
                Dim kvpDEl As KeyValuePair(Of String, String) = m_lstSignNameInfo.Find(Function(x) x.Key = kvp.Key AndAlso x.Value = kvp.Value)
                m_lstSignNameInfo.Remove(kvpDEl)
            Catch ex As Exception

            End Try
        End Sub
        '文字列strTextから、名前（Name）を消す
        Public Sub subSignNameDel(lstName As List(Of KeyValuePair(Of String, String)), strText As String, strDmy As String)
            ' lstName holds (sign, name) pairs and is changed in place. With an empty strDmy, each
            ' replacement Key found in strText removes the first pair named by that Key. The
            ' replacement name is then added, paired with the sign when strText has that name
            ' directly followed by the sign, or with "" when only the name appears. With a
            ' non-empty strDmy, names containing that marker are rewritten through the pairs keyed
            ' by the text before it.
            Try
                If strDmy = "" Then
                    'マッチ文字列が存在する場合
                    'マッチ文字列を消す
                    For Each kvp2 As KeyValuePair(Of String, String) In m_lstReplaceWord
                        ' Keys are escaped so they match literally. Prefixing
                        ' "" turns a Nothing strText into an empty string, which Regex.IsMatch
                        ' accepts.
                        If Regex.IsMatch("" & strText, Regex.Escape(kvp2.Key)) Then
                            Dim kvp As KeyValuePair(Of String, String) = lstName.Find(Function(x) x.Value = kvp2.Key)
                            If kvp.Value IsNot Nothing Then
                                If kvp2.Value <> "" Then
                                    ' Example: with replacement ("Sato", "Suzuki"), pair ("10",
                                    ' "Sato") and text containing "Suzuki10", ("10", "Suzuki") is
                                    ' added and ("10", "Sato") removed.
                                    If Regex.IsMatch("" & strText, Regex.Escape(kvp2.Value & kvp.Key)) Then
                                        Dim kvpPro As KeyValuePair(Of String, String) = lstName.Find(Function(x) x.Value = kvp2.Value)
                                        If lstName.FindIndex(Function(x) x.Value = kvp2.Value) < 0 Then
                                            lstName.Add(New KeyValuePair(Of String, String)(kvp.Key, kvp2.Value))
                                        End If
                                    ElseIf kvp.Key.Length > 0 AndAlso Regex.IsMatch("" & strText, Regex.Escape(kvp2.Value)) Then
                                        If lstName.FindIndex(Function(x) x.Value = kvp2.Value) < 0 Then
                                            lstName.Add(New KeyValuePair(Of String, String)("", kvp2.Value))
                                        End If
                                    End If
                                End If
                                '削除する
                                lstName.Remove(kvp)
                            End If
                        End If
                    Next
                Else    'strDmy <>""の場合
                    Dim lstNew2 As New List(Of KeyValuePair(Of String, String))
                    ' The loop walks a copy because it removes from and adds to lstName, which
                    ' would make a For Each over lstName itself throw.
                    lstNew2.AddRange(lstName)
                    For Each kvp As KeyValuePair(Of String, String) In lstNew2
                        If kvp.Value = "" Then Continue For
                        Dim mt As Match = Regex.Match("" & kvp.Value, Regex.Escape(strDmy))
                        If mt.Success = True Then
                            Dim strBfWord As String
                            Dim strAfWord As String
                            strBfWord = ""
                            strAfWord = ""
                            'dummyの前後の文字列を調べる
                            If mt.Index > 0 Then
                                ' lng counts the characters after the marker, so strBfWord is the
                                ' text after it. Example: "SatoXX12" with strDmy "XX" gives Index
                                ' 4, lng 8 - (4 + 2) = 2, strBfWord "12" and strAfWord "Sato".
                                Dim lng As Integer = kvp.Value.Length - (mt.Index + strDmy.Length)
                                strBfWord = Right(kvp.Value, lng)
                            End If
                            ' The text before the dummy is taken when the dummy is not at the
                            ' start of the value.
                            If mt.Index > 0 Then
                                strAfWord = Left(kvp.Value, mt.Index)
                            End If
                            'dummyの直前の文字が存在しない場合は次へ
                            If strAfWord = "" Then Continue For
                            'replaceListの左辺値に直前の文字列があるか
                            Dim lstSign2 As List(Of KeyValuePair(Of String, String)) = m_lstReplaceWord.FindAll(Function(x) x.Key = strAfWord)
                            ' The pair is dropped when any replacement is keyed by the text before
                            ' the marker, even if the loop below adds nothing.
                            If lstSign2.Count > 0 Then
                                lstName.Remove(kvp)
                            End If
                            For Each kvp2 As KeyValuePair(Of String, String) In lstSign2
                                ' Continuing the example, replacement ("Sato", "Suzuki") and text
                                ' containing "Suzuki12" add ("Suzuki12", "SuzukiXX12").
                                If Regex.IsMatch("" & strText, Regex.Escape(kvp2.Value & strBfWord)) Then
                                    If lstName.FindIndex(Function(x) x.Value = kvp2.Value & strDmy & strBfWord) < 0 Then
                                        lstName.Add(New KeyValuePair(Of String, String)(kvp2.Value & strBfWord, kvp2.Value & strDmy & strBfWord))
                                    End If
                                ElseIf strBfWord.Length > 0 AndAlso Regex.IsMatch("" & strText, Regex.Escape(kvp2.Value)) Then
                                    '名前が入って無くてdummyだけ変換されている場合
                                    If lstName.FindIndex(Function(x) x.Value = kvp2.Value & strDmy) < 0 Then
                                        ' Here the text has the replacement name without the
                                        ' suffix, so the marker is appended with no suffix, e.g.
                                        ' ("Suzuki", "SuzukiXX").
                                        lstName.Add(New KeyValuePair(Of String, String)(kvp2.Value, kvp2.Value & strDmy))
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub

        Public Sub subNameDel(lstName As List(Of String), strText As String)
            Try
                ' For each name matched in strText, the name leaves lstName, and its replacement
                ' joins it if the text holds that too. An empty Key is an empty pattern
                ' that matches any text. An empty replacement is not added to lstName.
                For Each kvp As KeyValuePair(Of String, String) In m_lstReplaceWord
                    If Regex.IsMatch("" & strText, Regex.Escape(kvp.Key)) Then
                        If lstName.Contains(kvp.Key) Then lstName.Remove(kvp.Key)
                        If kvp.Value <> "" AndAlso Regex.IsMatch("" & strText, Regex.Escape(kvp.Value)) Then
                            If lstName.Contains(kvp.Value) = False Then
                                lstName.Add(kvp.Value)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        Public Sub subNameReflect(lstName As List(Of String), strText As String)
            Try
                ' Names are added at most once, in m_lstSignNameInfo order: pair ("10", "Sato")
                ' adds "Sato" when strText contains "Sato10".
                For Each kvp As KeyValuePair(Of String, String) In m_lstSignNameInfo
                    ' An empty combined pattern would match any text; a pair with an empty sign is
                    ' matched on the name alone.
                    If kvp.Value & kvp.Key = "" Then Continue For
                    If Regex.IsMatch("" & strText, Regex.Escape(kvp.Value & kvp.Key)) Then
                        If kvp.Value.Length > 0 AndAlso lstName.Contains(kvp.Value) = False Then
                            lstName.Add(kvp.Value)
                            Continue For
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        'サインファイルリストに名前を追加する
        Public Sub subSignNameAdd(lstPair As List(Of KeyValuePair(Of String, String)))
            Try
                ' Duplicates within lstPair are stored once, since each search sees pairs added
                ' earlier in the same call; Nothing counts as an empty name.
                For Each kvp As KeyValuePair(Of String, String) In lstPair
                    If kvp.Value = "" Then Continue For
                    'サインファイルリストにない場合は追加する
                    Dim lstPairWork As List(Of KeyValuePair(Of String, String)) = m_lstSignNameInfo.FindAll(Function(x) x.Key = kvp.Key AndAlso x.Value = kvp.Value)
                    If lstPairWork.Count = 0 Then
                        Dim kvpW As New KeyValuePair(Of String, String)(kvp.Key, kvp.Value)
                        m_lstSignNameInfo.Add(kvpW)
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        'サインファイルリストに名前を追加する
        Public Sub subSignNameAdd2(srtSign As String, strName As String)
            Try
                ' An empty or Nothing name changes nothing, while an empty sign is still stored.
                If strName = "" Then Exit Sub
                'サインファイルリストにない場合は追加する
                Dim lstPairWork As List(Of KeyValuePair(Of String, String)) = m_lstSignNameInfo.FindAll(Function(x) x.Key = srtSign AndAlso x.Value = strName)
                If lstPairWork.Count = 0 Then
                    Dim kvpW As New KeyValuePair(Of String, String)(srtSign, strName)
                    m_lstSignNameInfo.Add(kvpW)
                End If
            Catch ex As Exception

            End Try
        End Sub

    End Class
    ''' <summary>
    ''' The property initializers run before the constructor body, so the arguments, False when
    ''' omitted, decide both flags.
    ''' </summary>
    Private Class AboveStatus
        Public Sub New(Optional blnExistNoAboveWord As Boolean = False, Optional blnExistNeedAboveWord As Boolean = False)
            ExistNoAboveWord = blnExistNoAboveWord
            ExistNeedAboveWord = blnExistNeedAboveWord
        End Sub
        Public Property ExistNoAboveWord As Boolean = False
        Public Property ExistNeedAboveWord As Boolean = False
    End Class

    Private Enum SIGN_INSERT_RANGE_TYPE
        Selected = 0
        Form = 1
        Claim = 2
    End Enum

    Public Enum START_R_TYPE
        Non = 0
        StartR = 1
        Etc = 2
        Pro = 3
    End Enum

    Public Delegate Sub SampleWordConfigChangedEventHandler()

End Class

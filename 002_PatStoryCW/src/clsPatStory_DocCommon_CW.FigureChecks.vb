' Checks the figure section of a document for image identifier lines of the form 【图N】＊ＩＭＧ［ID］, and
' builds word counts for a single claim. FigureDocCheckForN finds each such line with one regex
' and builds an ImageIDInfoForN for it. It passes its own DataCheck to every entry, so line-level
' and section-level warnings collect in one place. Each ImageIDInfoForN splits its ID into a
' leading project part and a trailing part that must equal the figure number. The parent then
' checks figure-number order, repeats, whether the project parts agree, and any leftover text.
' ClaimTextWordInfo builds a word list for one claim and links words through an optional mapping,
' and SameItemID holds three strings.
Imports System.Text
Imports System.Text.RegularExpressions

Imports PatStoryCW.clsPatStory_Common_CW_BL

Partial Public Class clsPatStory_DocCommon_CW

#Region "内部クラス"
    ''' <summary>
    ''' 【】情報。
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ClaimTextWordInfo

#Region "メンバー変数"
        ''' <summary>
        ''' 請求項No
        ''' </summary>
        ''' <remarks></remarks>
        Private m_intClaimNo As Integer

        ''' <summary>
        ''' 請求項テキスト
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strClaimText As String

        ''' <summary>
        ''' TextWord情報
        ''' </summary>
        ''' <remarks></remarks>
        Private m_twlClaim As TextWordList = Nothing
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ。
        ''' </summary>
        ''' <param name="intClaimNo">請求項No</param>
        ''' <param name="strClaimText">請求項テキスト</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal intClaimNo As Integer, ByVal strClaimText As String _
                        , ByVal oWin As Microsoft.Office.Interop.Word.Window, ByVal rbn As rbnCW _
                        , Optional ByVal lstAcceptWord As List(Of String) = Nothing _
                        , Optional ByVal dicSuperLow As Dictionary(Of String, List(Of String)) = Nothing _
                        )

            Me.m_intClaimNo = intClaimNo
            Me.m_strClaimText = strClaimText
            Me.m_twlClaim = GetTextWordList(Me.m_strClaimText, True, True, _
                                            lstAcceptWord, True, oWin, rbn)

            'High
            If (Not dicSuperLow Is Nothing) Then
                ' lstCnt is the list returned by WordCountList; entries found below are changed in
                ' place and new entries are appended to it.
                Dim lstCnt As List(Of WordCountInfo) = Me.m_twlClaim.WordCountList
                Dim lstLow As New List(Of WordCountInfo)
                ' The loop runs over a copy because lstCnt gets new entries inside it, and
                ' changing a List(Of T) during For Each throws InvalidOperationException; entries
                ' appended here are never themselves looked up in dicSuperLow.
                lstLow.AddRange(lstCnt)
                For Each CntInf As WordCountInfo In lstLow
                    Dim wd As String = CntInf.Word
                    ' Each claim word that is a key in dicSuperLow has every word it maps to
                    ' tagged with it as SuperWord.
                    If (dicSuperLow.ContainsKey(wd)) Then
                        Dim lstHigh As List(Of String) = dicSuperLow(wd)
                        For Each Hwd As String In lstHigh
                            ' Only an entry whose SuperWord is still empty can be tagged. Example:
                            ' keys A and B both map to C, and C occurs once; the pass for A sets
                            ' C.SuperWord = A, and the pass for B finds no untagged C, so it
                            ' appends (C, 0, Nothing, B).
                            Dim HInf As WordCountInfo = lstCnt.Find(Function(x) x.Word = Hwd AndAlso x.SuperWord = "")
                            If (Not HInf Is Nothing) Then
                                HInf.SuperWord = wd
                            Else
                                ' A mapped word not present in the claim is still recorded, with
                                ' count 0 and no further data, so that it can carry its SuperWord.
                                lstCnt.Add(New WordCountInfo(Hwd, 0, Nothing, wd))
                            End If
                        Next
                    End If
                Next
            End If
        End Sub
#End Region

#Region "プロパティ"
        ''' <summary>
        ''' 請求項Noを返します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ClaimNo() As Integer
            Get
                Return Me.m_intClaimNo
            End Get
        End Property

        ''' <summary>
        ''' 請求項テキストを返します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ClaimText() As String
            Get
                Return Me.m_strClaimText
            End Get
        End Property

        ''' <summary>
        ''' 請求項テキスト情報を返します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ClaimTextWordList() As TextWordList
            Get
                ' Returns the list built in the constructor, including any SuperWord tags and
                ' zero-count entries added there.
                Return Me.m_twlClaim
            End Get
        End Property
#End Region
    End Class

#End Region


    ''' <summary>
    ''' `DOC_ID',`KEYWORD',`ID'で一致する
    ''' </summary>
    ''' <remarks></remarks>
    Private Class SameItemID

#Region "コンストラクタ"
        ''' <summary>
        ''' Stores the three strings exactly as given; nothing here checks or changes them.
        ''' </summary>
        Public Sub New(ByVal strID As String, ByVal strKeyWord As String, ByVal strIncludeOtherID As String)
            Me.m_strID = strID
            Me.m_strKeyWord = strKeyWord
            Me.m_strIncludeOtherID = strIncludeOtherID
        End Sub
#End Region

#Region "変数"
        ''' <summary> ID </summary>
        ''' <remarks></remarks>
        Private m_strID As String
        ''' <summary> キーワード </summary>
        ''' <remarks></remarks>
        Private m_strKeyWord As String
        ''' <summary> 同じID同士でも中に別のIDを含むIDがあること </summary>
        ''' <remarks></remarks>
        Private m_strIncludeOtherID As String
#End Region

#Region "プロパティ"
        Public ReadOnly Property ID() As String
            Get
                Return Me.m_strID
            End Get
        End Property
        Public ReadOnly Property KeyWord() As String
            Get
                Return Me.m_strKeyWord
            End Get
        End Property
        Public ReadOnly Property IncludeOtherID() As String
            Get
                Return Me.m_strIncludeOtherID
            End Get
        End Property
#End Region

    End Class

    ''' <summary>
    ''' FIGUREの書式を調べます。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FigureDocCheckForN

#Region "定数"
        Public Const PROJECT_IMAGE_NO_GRP As String = "P_IMAGE_NO"
        Public Const PROJECT_IMAGE_ID_GRP As String = "P_IMAGE_ID"
        ''' <summary>
        ''' Figure number: leading digits, then any mix of half- or full-width letters, digits,
        ''' dots, parentheses and dash variants, e.g. 1, 12A, 3(a) or 2-1.
        ''' </summary>
        Public Const IMAGE_NO_PATTERN As String = "\d+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―]*"
        ''' <summary>
        ''' Full identifier line 【图number】＊ＩＭＧ［ID］, where ID is one or more half- or full-width
        ''' letters or digits, e.g. 【图1】＊ＩＭＧ［AB01］; the named groups extract the number and the ID,
        ''' and ImageIDInfoForN anchors the same pieces to check a single line.
        ''' </summary>
        Public Const PROJECT_IMAGE_ID_PTN As String = "【图(?<" & PROJECT_IMAGE_NO_GRP & ">" & IMAGE_NO_PATTERN & ")】＊ＩＭＧ［" _
                                    & "(?<" & PROJECT_IMAGE_ID_GRP & ">[\dA-Za-zＡ-Ｚａ-ｚ]+)" _
                                    & "］"
#End Region

#Region "変数"
        ''' <summary>
        ''' 警告
        ''' </summary>
        ''' <remarks></remarks>
        Private m_dtc As New DataCheck(True)
        ''' <summary>
        ''' 現在の行のイメージID情報
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstInf As New List(Of ImageIDInfoForN)
        ''' <summary>
        ''' 図面データの最後から２つ目のテーブルに枠線（オンとオフ）をコマンドタグで挿入されている場合、<see cref="True" />
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnReqImages As Boolean
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strFigDocText">FIGUREの範囲テキスト</param>
        ''' <param name="blnReqImages">図面データの最後から２つ目のテーブルに枠線（オンとオフ）をコマンドタグで挿入されている場合、True</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strFigDocText As String, ByVal blnReqImages As Boolean)
            ' All parsing and checking happens during construction, so every property is final
            ' once New returns.
            Me.SetInit(strFigDocText, blnReqImages)
        End Sub
#End Region

#Region "プロパティ"
        ''' <summary>
        ''' IMAGEがあればTrue
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ExistFigure() As Boolean
            Get
                ' False when the text held no identifier line; in that case SetInit adds no
                ' section-level warnings, because those checks all sit under its count test.
                Return Me.m_lstInf.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' イメージID情報リスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageIDInfoList() As List(Of ImageIDInfoForN)
            Get
                ' Returns the internal list itself, so a caller that changes it changes this
                ' object's state.
                Return Me.m_lstInf
            End Get
        End Property

        ''' <summary>
        ''' 図面データの最後から２つ目のテーブルに枠線（オンとオフ）をコマンドタグで挿入されている場合、True
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ReqImages() As Boolean
            Get
                Return Me.m_blnReqImages
            End Get
        End Property

        ''' <summary>
        ''' 警告
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Warning() As DataCheck
            Get
                ' Holds the warnings from this class and from every ImageIDInfoForN it created,
                ' since each one is given this same instance.
                Return Me.m_dtc
            End Get
        End Property
#End Region

#Region "初期処理"
        ''' <summary>
        ''' 初期処理
        ''' </summary>
        ''' <param name="strFigDocText">FIGUREの範囲テキスト</param>
        ''' <param name="blnReqImages">図面データの最後から２つ目のテーブルに枠線（オンとオフ）をコマンドタグで挿入されている場合、True</param>
        ''' <remarks></remarks>
        Private Sub SetInit(ByVal strFigDocText As String, ByVal blnReqImages As Boolean)
            ' Kept only for the ReqImages property; none of the checks below reads it.
            Me.m_blnReqImages = blnReqImages

            '附図対応
            Dim matches As System.Text.RegularExpressions.MatchCollection = _
                System.Text.RegularExpressions.Regex.Matches("" & strFigDocText, PROJECT_IMAGE_ID_PTN)

            ' The text was prefixed with "" so that Nothing becomes an empty string; each match is
            ' a whole identifier line, and its ImageIDInfoForN parses and checks it, reporting to
            ' m_dtc.
            For Each mtc As Match In matches
                Dim ition As New ImageIDInfoForN(mtc.Value, Me.m_dtc)
                Me.m_lstInf.Add(ition)
            Next
            ' Every section-level check needs at least one identifier line; text without any is
            ' not reported here.
            If (Me.m_lstInf.Count > 0) Then

                '書式チェック
                Dim strLstItem As List(Of String) = (From p In Me.m_lstInf Select p.ImageNo).ToList
                ' Comparing the numbers in document order with a sorted copy, index by index,
                ' finds the first place where the order breaks; LINQ Order By is stable, so equal
                ' keys keep their relative order.
                Dim strLstSortItem As List(Of String) = (From p In strLstItem Order By New SignNumSortKey(p) Select p).ToList
                Dim strPrevImageNo As String = ""
                For ismIndex As Integer = 0 To strLstSortItem.Count - 1
                    Dim strWarnMsg As String = ""
                    ' Both lists have the same length, so one index walks them together.
                    Dim strImageNo As String = strLstItem(ismIndex)
                    Dim strSortImageNo As String = strLstSortItem(ismIndex)
                    Dim strImageNoShow As String = "图" & strImageNo
                    '【図】
                    Dim strItem As String = "【" & strImageNoShow & "】"
                    ' A mismatch at an index means document order differs from sorted order.
                    ' Example: numbers 2, 1 sort to 1, 2; at index 0 the sorted 1 differs from 2,
                    ' so 图2 is reported.
                    If (strSortImageNo <> strImageNo) Then
                        strWarnMsg = clsUtil_CW.GetStringFormat("{0}的顺序不正确。", strImageNoShow)
                    ElseIf (strSortImageNo = strPrevImageNo) Then
                        ' When the orders agree, a value equal to the previous sorted value is a
                        ' repeat. Example: 1, 2, 2 sorts the same, and index 2 reports 图2 as
                        ' entered more than once.
                        strWarnMsg = clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strImageNoShow)
                    End If
                    If (strWarnMsg <> "") Then
                        'エラーがある場合

                        '中断
                        Me.AddWarn(strItem, clsUtil_CW.GetStringFormat("{0}" & vbCrLf _
                                                 & "（中断以后的顺序检查。）", strWarnMsg), strImageNo)
                        ' Only the first problem is reported; the message states that later order
                        ' checks were stopped, and strNo carries the failing figure number.
                        Exit For
                    End If
                    ' The previous value follows the sorted list, which matches the document list
                    ' up to this index.
                    strPrevImageNo = strSortImageNo
                Next

                '案件番号
                Dim strImageProject As List(Of String) = (From p In Me.m_lstInf Select p.ProjectNo Distinct).ToList
                ' Collects the distinct project parts of all lines; more than one gives a single
                ' warning listing them, e.g. IDs AB01 and CD02 give AB,CD. A line that went
                ' through the too-short-ID branch keeps an empty project part, which also counts
                ' as one value here.
                If (strImageProject.Count > 1) Then
                    'ID毎に案件番号を持っている場合

                    '案件番号
                    Dim strImageProjectLst As String = ""
                    ' Joined with commas in the order Distinct yields them, which is the order of
                    ' first appearance.
                    For Each pro As String In strImageProject
                        If (strImageProjectLst <> "") Then
                            strImageProjectLst &= ","
                        End If
                        strImageProjectLst &= pro
                    Next

                    Me.AddWarn("附图 ", clsUtil_CW.GetStringFormat("记载了多个案件编号。" & vbCrLf _
                                    & "（{0}）", strImageProjectLst))
                End If

                'PROJECT_IMAGE_IDパターン削除
                Dim strImageWithoutIDPtn As String = System.Text.RegularExpressions.Regex.Replace("" _
                                                                & strFigDocText, PROJECT_IMAGE_ID_PTN, "")
                ' After all identifier lines are removed, the rest is trimmed by TrimMultiLine;
                ' any non-empty result means the section held other text.
                strImageWithoutIDPtn = clsUtil_CW.TrimMultiLine(strImageWithoutIDPtn)
                If (strImageWithoutIDPtn <> "") Then
                    ' Only the first leftover token goes into the message: everything from the
                    ' first whitespace character to the end is cut, e.g. "note see below" becomes
                    ' "note".
                    strImageWithoutIDPtn = System.Text.RegularExpressions.Regex.Replace("" _
                                                                & strImageWithoutIDPtn, "\s[\s\S]*$", "")
                    Me.AddWarn("附图 ", clsUtil_CW.GetStringFormat("包含附图图像识别ID模式以外的字符串。" & vbCrLf _
                                    & "（{0}）", strImageWithoutIDPtn))
                End If

            End If
        End Sub
#End Region

#Region "警告メッセージを追加する"
        ''' <summary>
        ''' 警告メッセージを追加する
        ''' </summary>
        ''' <param name="strItem">項目</param>
        ''' <param name="strMsg">メッセージ</param>
        ''' <param name="strNo">対象項目に複数の情報がある場合の識別No</param>
        ''' <remarks></remarks>
        Private Sub AddWarn(ByVal strItem As String, ByVal strMsg As String, Optional ByVal strNo As String = Nothing)
            ' Every warning from this class is filed under FIGURE as a Format check for both media
            ' with type Others; only the order check passes strNo.
            Me.m_dtc.AddWarn("FIGURE", "FIGURE", strItem _
                            , DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, strMsg, strNo, Nothing, False)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' イメージID情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ImageIDInfoForN

#Region "変数"
        ''' <summary>
        ''' エラー
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnErr As Boolean = False
        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strText As String
        ''' <summary>
        ''' 附図番号(附図番号の文字列形式)
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strNo As String
        ''' <summary>
        ''' 附図ProjectNo
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strProjectNo As String = ""
        ''' <summary>
        ''' 附図ID
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strImageFileID As String = ""

        ''' <summary>
        ''' ImageNoと同じProjectNoの附図IDがあればTrue
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnIsMatchImageNo As Boolean = False
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strText">【图1】＊ＩＭＧ［${P_IMAGE_ID}］</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strText As String, ByVal dtc As DataCheck)
            ' All parsing happens here and the properties only read the results; Err becomes True
            ' whenever this instance adds a warning.
            Me.SetInit(strText, dtc)
        End Sub
#End Region

#Region "プロパティ"
        ''' <summary>
        ''' エラー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Err() As Boolean
            Get
                Return Me.m_blnErr
            End Get
        End Property

        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Text() As String
            Get
                Return Me.m_strText
            End Get
        End Property

        ''' <summary>
        ''' 附図番号(附図番号の文字列形式)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageNo() As String
            Get
                ' Nothing when the text did not match the anchored pattern; otherwise the number
                ' exactly as written, with any full-width characters kept.
                Return Me.m_strNo
            End Get
        End Property

        ''' <summary>
        ''' 附図ProjectNo
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProjectNo() As String
            Get
                ' Empty when the text failed to parse or when the ID was not longer than the
                ' number part.
                Return Me.m_strProjectNo
            End Get
        End Property

        ''' <summary>
        ''' 附図ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageFileID() As String
            Get
                ' The ID after ConvNarrowChar, which is the form used in the comparisons in
                ' SetInit.
                Return Me.m_strImageFileID
            End Get
        End Property
#End Region

#Region "附図番号を比較する"
        ''' <summary>
        ''' 附図番号を比較する
        ''' </summary>
        ''' <param name="strNo">附図番号の文字列形式</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EqualNo(ByVal strNo As String) As Boolean
            ' Plain string equality with the stored number, without padding or conversion, so "01"
            ' does not equal "1".
            Return strNo = Me.m_strNo
        End Function
#End Region

#Region "初期処理"
        ''' <summary>
        ''' 初期処理
        ''' </summary>
        ''' <param name="strText">【图1】＊ＩＭＧ［${P_IMAGE_ID}］</param>
        ''' <remarks></remarks>
        Private Sub SetInit(ByVal strText As String, ByVal dtc As DataCheck)
            Me.m_strText = strText

            ' Anchored form of PROJECT_IMAGE_ID_PTN, so the whole text must be exactly one
            ' identifier line; the caller passes one match of the unanchored pattern.
            Dim mtc As Match = System.Text.RegularExpressions.Regex.Match("" & Me.m_strText _
                                 , "^【图(?<" & FigureDocCheckForN.PROJECT_IMAGE_NO_GRP _
                                           & ">" & FigureDocCheckForN.IMAGE_NO_PATTERN & ")】＊ＩＭＧ［" _
                                           & "(?<" & FigureDocCheckForN.PROJECT_IMAGE_ID_GRP & ">[\dA-Za-zＡ-Ｚａ-ｚ]+)" _
                                           & "］$")
            If (mtc.Success) Then
                '書式OK

                '【】
                Me.m_strNo = mtc.Groups(FigureDocCheckForN.PROJECT_IMAGE_NO_GRP).Value
                ' Item label for the warnings below, built from the number as written.
                Dim strItem As String = "【图" & Me.m_strNo & "】"

                Me.m_strImageFileID = clsUtil_CW.ConvNarrowChar(mtc.Groups(FigureDocCheckForN.PROJECT_IMAGE_ID_GRP).Value)
                Dim strRight As String

                ' The number part at the end of the ID must be as long as the figure number, or
                ' one character longer when a zero is padded on.
                Dim intNoMinDigits As Integer = Me.m_strNo.Length
                Dim strNoPadL As String = Me.m_strNo
                Dim mtcR As Match = System.Text.RegularExpressions.Regex.Match("" & Me.m_strNo _
                                                 , "^\d+")
                ' A figure number that starts with exactly one digit is compared as if it had a
                ' leading zero. Example: 1 becomes 01 and 1A becomes 01A, each needing one more ID
                ' character; 12 stays 12.
                If (mtcR.Success _
                    AndAlso mtcR.Length = 1) Then
                    '附図番号が１桁の数値で始まる場合

                    '先頭に０を補って比較
                    intNoMinDigits += 1
                    strNoPadL = "0" & strNoPadL
                End If

                Dim intFileIDLen As Integer = Me.m_strImageFileID.Length
                ' The ID must be strictly longer than the number part, so that at least one
                ' character is left for the project part.
                If (intFileIDLen > intNoMinDigits) Then
                    '附図ID文字列長が附図番号文字列長より大きい場合

                    '案件番号部分
                    strRight = Right(Me.m_strImageFileID, intNoMinDigits)
                    ' Example: number 1 with ID AB01 gives 2 digits, right part 01 and project AB;
                    ' the padded 01 matches, so no warning is added.
                    Me.m_strProjectNo = Left(Me.m_strImageFileID, intFileIDLen - intNoMinDigits)

                    '附図番号と附図IDの番号部分は一致していないとダメ
                    If (clsUtil_CW.ConvNarrowChar(strNoPadL) <> strRight) Then
                        ' The padded number goes through ConvNarrowChar, like the ID, before the
                        ' comparison. Example: number 2 with ID AB01 compares right part 01 with
                        ' 02 and adds this warning, while ProjectNo stays AB.
                        Me.AddWarn(dtc, strItem, clsUtil_CW.GetStringFormat("附图图像识别ID与附图编号不一致。" & vbCrLf _
                                        & "（{0}）", Me.m_strImageFileID), Me.m_strNo)
                        Me.m_blnErr = True
                    End If
                Else
                    ' Example: number 1 with ID 01 gives 2 characters, which is not more than the
                    ' 2 required, so it is reported as an invalid ID and ProjectNo stays empty.
                    Me.AddWarn(dtc, strItem, clsUtil_CW.GetStringFormat("附图图像识别ID不正确。" & vbCrLf _
                                    & "（{0}）", Me.m_strImageFileID), Me.m_strNo)
                    Me.m_blnErr = True
                End If
            Else
                ' Text that is not exactly one identifier line is reported under the general item
                ' 附图 with the whole text, and ImageNo stays Nothing.
                Me.AddWarn(dtc, "附图", clsUtil_CW.GetStringFormat("附图图像识别ID不正确。" & vbCrLf _
                                    & "（{0}）", Me.m_strText))
                Me.m_blnErr = True
            End If
        End Sub
#End Region

#Region "警告メッセージを追加する"
        ''' <summary>
        ''' 警告メッセージを追加する
        ''' </summary>
        ''' <param name="dtc">警告クラス</param>
        ''' <param name="strItem">項目</param>
        ''' <param name="strMsg">メッセージ</param>
        ''' <param name="strNo">対象項目に複数の情報がある場合の識別No</param>
        ''' <remarks></remarks>
        Private Sub AddWarn(ByVal dtc As DataCheck, ByVal strItem As String, ByVal strMsg As String, Optional ByVal strNo As String = Nothing)
            ' Writes to the DataCheck passed in, which FigureDocCheckForN supplies as its own,
            ' using the same fixed categories it uses.
            dtc.AddWarn("FIGURE", "FIGURE", strItem _
                            , DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, strMsg, strNo, Nothing, False)
        End Sub
#End Region

    End Class

End Class

' Holds two nested helper classes. ApplicationData provides a fee calculation, a line-joined list
' of letter numbers, default-filled new rows and a re-sort of the agent table. SpecificationData
' does all of its work in its constructor, which calls GetSpecificationItemData once. That method
' cleans the raw specification text, can check paragraph numbering and empty paragraphs, splits
' the text into heading items and tidies each item. It fills private fields that the read-only
' properties then expose. Parsing reads the m_dtDocItem, m_dtDocKeyword and m_dtFormName tables of
' modAddInDBMng_StartUpCW, so those tables must be loaded before any SpecificationData is built.
Imports System.Text.RegularExpressions
Imports System.Web

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' 申请项目集成管理用数据クラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ApplicationData

        ''' <summary>
        ''' 新規レコードを取得（デフォルト値設定済み）
        ''' </summary>
        ''' <param name="dt">取得する情報のタイプ</param>
        ''' <returns>新規レコード</returns>
        ''' <remarks></remarks>
        Private Function GetDefaultNewRow(ByVal dt As DataTable) As DataRow
            ' Builds a detached row from the table's schema. String columns get "" and every other
            ' column gets 0, so callers never see DBNull. The row is not added to dt; the caller
            ' must add it.
            Dim dr As DataRow

            dr = dt.NewRow
            For Each col As DataColumn In dt.Columns
                If col.DataType Is GetType(String) Then
                    dr.Item(col.ColumnName) = ""
                Else
                    dr.Item(col.ColumnName) = 0
                End If
            Next

            Return dr

        End Function

        ''' <summary>
        ''' 文書番号追加
        ''' </summary>
        ''' <param name="strNo"></param>
        ''' <remarks></remarks>
        Private Sub AppendLetterNo(ByVal strNo As String)

            ' Keeps a CRLF-separated list. The first number is stored without a leading break, and
            ' each later one is preceded by vbCrLf. Example: "A", then " B " gives "A" & vbCrLf &
            ' "B", because only the appended part is trimmed.
            If Not m_strLetterNos = "" Then
                m_strLetterNos += vbCrLf
            End If
            m_strLetterNos += Trim(strNo)

        End Sub

        '----------------------------------------------------------------------------------------------
        '备注：这个方法用于计算费用。（常用）
        '----------------------------------------------------------------------------------------------

        ''' <summary>
        ''' 费用金额计算
        ''' </summary>
        ''' <param name="blnIsTokkyo">是否特許</param>
        ''' <param name="intClaimCnt">请求项数 分类前</param>
        ''' <param name="blnInsertComma">添加千位</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CalcFee(ByVal blnIsTokkyo As Boolean, ByVal intClaimCnt As Integer _
                                       , Optional ByVal blnInsertComma As Boolean = False) As String
            ' Decimal keeps the arithmetic exact before formatting. The result is returned as
            ' text, not a number.
            Dim decFee As Decimal = 0
            Dim strFormat As String

            '計算式がかわるらしい
            '特許:14000
            '実用:14000+(2100+100×請求項数)×3
            If blnIsTokkyo Then
                ' For the patent case the fee is a flat 14000, so intClaimCnt is ignored.
                decFee = 14000
            Else
                '実用
                decFee = 14000 + (2100 + intClaimCnt * 100) * 3
            End If

            ' With blnInsertComma, 21800 formats as "21,800"; without it, as "21800".
            If blnInsertComma Then
                strFormat = "#,##0"
            Else
                strFormat = "0"
            End If
            Return Format(decFee, strFormat)
        End Function

        ''' <summary>
        ''' 代理人情報をIS_APPOINT, IDX順に並べ替え、IDXを振り直す
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SortdtAgentInfoTable()
            Dim drSorted As DataRow()
            Dim drNew As DataRow
            Dim dtNew As DataTable
            Dim strKey As String

            ' Clone copies only the schema, so dtNew starts empty with the same columns and types.
            dtNew = m_dtAgentInfo.Clone()
            ' Selects every row (empty filter), ordered first by IS_APPOINT and then by IDX within
            ' each IS_APPOINT value.
            drSorted = m_dtAgentInfo.Select("", "IS_APPOINT, IDX")

            For i As Integer = 0 To drSorted.Length - 1
                drNew = dtNew.NewRow
                For Each clm As DataColumn In dtNew.Columns
                    strKey = clm.ColumnName
                    ' IDX is renumbered from 1 in sorted order, and all other columns are copied
                    ' as they are. Example: rows (IS_APPOINT 1, IDX 1), (0, 5), (0, 2) become (0,
                    ' 1), (0, 2), (1, 3).
                    If strKey = "IDX" Then
                        drNew(strKey) = i + 1
                    Else
                        drNew(strKey) = drSorted(i).Item(strKey)
                    End If
                Next
                dtNew.Rows.Add(drNew)
            Next

            ' Marks the rebuilt rows Unchanged so the new table does not report them as added
            ' rows. Replacing m_dtAgentInfo drops the old row states entirely.
            dtNew.AcceptChanges()
            m_dtAgentInfo = dtNew
        End Sub

    End Class


    ''' <summary>
    ''' 明細書の情報を管理するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class SpecificationData

        ''' <summary>
        ''' 書類のアイテムデータ
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstItemData As New List(Of PSItemData)
        ''' <summary>
        ''' 書類の図面・実験データ
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstFigExpData As New List(Of PSItemData)
        ''' <summary>
        ''' 書類の発明の名称
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strPatentName As String = ""
        ''' <summary>
        ''' 特許違則還是実用新案法則
        ''' </summary>
        ''' <remarks></remarks>
        Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None

        ''' <summary>
        ''' 明細書のチェック結果
        ''' </summary>
        ''' <remarks></remarks>
        Private m_dtc As DataCheck = Nothing

        ''' <summary>
        ''' 明細書の本文中に段落番号が存在するか
        ''' </summary>
        ''' <remarks></remarks>
        Private m_blnExistParagraphNo As Boolean

        ''' <summary>
        ''' 書類名称
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strDocTitle As String = ""

        ''' <summary>
        ''' 書類名称
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strDocTitleTMP As String = ""

        ''' <summary>
        ''' 明細書クラス
        ''' </summary>
        ''' <param name="strText">明細書全体テキスト</param>
        ''' <param name="blnRemoveParagraphNo">段落番号の抹消フラグ</param>
        ''' <param name="blnChkDoc">書類チェック実施フラグ</param>
        ''' <param name="lstNGWords">NGリスト</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strText As String, ByVal blnRemoveParagraphNo As Boolean _
                       , Optional ByVal blnChkDoc As Boolean = False, Optional ByVal lstNGWords As List(Of String) = Nothing)

            ' All parsing and checking happens here, so a constructed instance is already
            ' complete. Its fields are not recomputed afterwards.
            GetSpecificationItemData(strText, blnRemoveParagraphNo, blnChkDoc, lstNGWords)

        End Sub

        ''' <summary>
        ''' 発明の名称
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property PatentName() As String
            Get
                Return m_strPatentName
            End Get
        End Property
        Public ReadOnly Property Title() As String
            Get
                Return m_strDocTitle
            End Get
        End Property
        ''' <summary>
        ''' Filled only when GetDocTitle finds no title and the generic document name is used
        ''' instead; otherwise it stays "".
        ''' </summary>
        Public ReadOnly Property TitleTmp() As String
            Get
                Return m_strDocTitleTMP
            End Get

        End Property

        Private m_strText As String
        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get

        End Property

        ''' <summary>
        ''' 特許違則還是実用新案法則
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property TokuJitsuType() As TOKU_JITSU_TYPE
            Get
                Return m_typTokuJitsu
            End Get
        End Property


        ''' <summary>
        ''' Returns the live list rather than a copy, so callers that modify it change this
        ''' instance's items.
        ''' </summary>
        Public ReadOnly Property SpecificationItemList() As List(Of PSItemData)
            Get
                Return m_lstItemData
            End Get
        End Property

        ''' <summary>
        ''' Holds one FIGURE_EXPLAIN item per numbered child of the FIGURE item, in document order.
        ''' </summary>
        Public ReadOnly Property FigureExplanationList() As List(Of PSItemData)
            Get
                Return m_lstFigExpData
            End Get
        End Property

        ''' <summary>
        ''' チェック結果
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property CheckResult() As DataCheck
            Get
                ' Nothing unless the constructor was called with blnChkDoc = True.
                Return m_dtc
            End Get
        End Property

        ''' <summary>
        ''' 本文中に段落番号が存在するか
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property ExistParagraphNo() As Boolean
            Get
                Return m_blnExistParagraphNo
            End Get
        End Property

        ''' <summary>
        ''' 明細書のアイテムを取得する関数
        ''' </summary>
        ''' <param name="strText">明細書全体テキスト</param>
        ''' <param name="blnRemoveParagraphNo">段落番号の抹消フラグ</param>
        ''' <param name="blnChkDoc">書類チェック実施フラグ</param>
        ''' <param name="lstNGWords">NGリスト</param>
        ''' <remarks></remarks>
        Private Sub GetSpecificationItemData(ByVal strText As String, ByVal blnRemoveParagraphNo As Boolean _
                 , ByVal blnChkDoc As Boolean, ByVal lstNGWords As List(Of String))
            Dim dr() As DataRow
            Dim blnIsTokkyo As Boolean
            Dim hashItemName As Hashtable = Nothing

            Dim intNo As Integer
            Dim intNoLast As Integer
            Dim strNoKey As String
            Dim strPattern As String
            Dim mc As Match
            Dim mcs As MatchCollection
            Dim strParagraphNo As String
            Dim strParagraph As String

            '項目の順番チェックエラーの文字列
            Dim strErr As String = ""
            Dim strNo As String = ""
            Dim strOrigiNo As String
            Dim strTitle As String = ""
            Dim strFormName As String = ""
            Dim strFormName_AfterFix As String

            Dim lstCheckedPGNo As New List(Of String)
            Dim strTxtFix As String
            Dim blnExistFormName As Boolean = False
            Dim strFormNamePattern As String
            Dim lstItemData As List(Of PSItemData)
            Dim lstItemDataExceptNo As List(Of PSItemData)

            ' Cleanup order matters: tags are removed first, then lines are trimmed, and HTML
            ' entities are decoded last. Doing it this way means decoded characters are not
            ' treated as markup. The cleaned text is what the Text property returns.
            strText = clsUtil_CW.RemoveTextTag(strText, True)
            '全角&半角スペース削除(&nbsp;をLeftTrim->Join->RightTrim)
            strText = HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))
            m_strText = strText
            ' True only when paragraph numbers are being kept and the text has at least one marker
            ' of four or more digits in full-width brackets, such as 【0001】. A marker like 【001】
            ' does not count.
            m_blnExistParagraphNo = Not blnRemoveParagraphNo AndAlso Regex.IsMatch("" & strText, "【(?<PARA_NO>\d{4,})】")

            '20170130 add request no=3
            m_typTokuJitsu = CheckTokuJitsuKeyWord("SPECIFICATION", strText)
            ' The patent/utility type decides which item-name hash, DataCheck rules and default
            ' FORM heading are used later.
            blnIsTokkyo = IsTokkyoType(m_typTokuJitsu)

            '書類タイトルの設定
            strTitle = GetDocTitle("SPECIFICATION", strText, m_strDocTitle)
            ' When no title is found in the text, the generic document name becomes the title
            ' passed to GetItemData and to the fallback FORM item.
            If strTitle = "" Then
                strTitle = clsPatStory_Common_CW_BL.GetSimpleDocName("SPECIFICATION")
                m_strDocTitleTMP = strTitle
            End If

            If blnChkDoc Then
                'ハッシュ作成
                m_dtc = New DataCheck(blnIsTokkyo)
                ' hashItemName is created only here, so the later TITLE-missing warning depends on
                ' the same blnChkDoc condition.
                hashItemName = ItemNameHash(blnIsTokkyo)

                '20170127 add 図面(段落を含む)のある段落番号順序チェック誤作動
                'Add ↓↓↓

                'パラグラフ部分の本文から【】で囲まれているパラグラフ番号部分を取り出す
                dr = modAddInDBMng_StartUpCW.m_dtDocItem.Select("DOC_ID " + clsUtil_CW.ConvSQLChar_WhereEqual("SPECIFICATION", False) _
                                                     & " AND DATA_ALIGN = " & 1 & " AND ID " _
                                                     & clsUtil_CW.ConvSQLChar_WhereEqual("DOC_SPECIFICATION", True) _
                                                     & " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual("TITLE", True))
                ' Produces a SQL-style list such as " IN (x,y)", with each ID passed through
                ' ConvSQLChar and separated by commas. It is then used as the ID filter on the
                ' keyword table.
                strNoKey = " IN ("
                For i As Integer = 0 To dr.Length - 1
                    If i > 0 Then
                        strNoKey += ","
                    End If
                    strNoKey += clsUtil_CW.ConvSQLChar("" & dr(i).Item("ID"))
                Next
                strNoKey += ")"
                dr = modAddInDBMng_StartUpCW.m_dtDocKeyword.Select("DOC_ID " + clsUtil_CW.ConvSQLChar_WhereEqual("SPECIFICATION", False) _
                                                                    & " AND APP_ITEM " _
                                                                    & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False) _
                                                                    + " AND ID " + strNoKey)

                strFormNamePattern = GetKeyWordPattern(dr, False)
                ' Matches a paragraph marker followed only by whitespace and then either a heading
                ' keyword or another marker, meaning the paragraph has no body. Example: "【0005】"
                ' directly followed by "【0006】" flags 0005. Only the first marker of each match is
                ' reported.
                strPattern = "(?<PARAGRAPH>【(?<PARA_NO>\d{4,})】)\s*(" & strFormNamePattern & "|【\d{4,}】)"
                mcs = Regex.Matches("" & strText, strPattern)
                For Each mc In mcs
                    strParagraphNo = mc.Groups("PARA_NO").Value
                    strParagraph = mc.Groups("PARAGRAPH").Value
                    m_dtc.AddWarn("SPECIFICATION", strParagraphNo, strParagraph, DataCheckWarn.CHECK_TYPE.NoData _
                                  , DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.NoData _
                                  , clsUtil_CW.GetStringFormat("段落{0}的内容为空。", strParagraph), Nothing, Nothing, False)
                Next



                ' ↑↑↑ 20170130 add 図面(段落を含む)のある段落番号順序チェック誤作動
                '段落番号チェックの正規表現を作成

                strPattern = "【(?<PARA_NO>\d{4,})】"
                mcs = Regex.Matches("" & strText, strPattern)
                intNoLast = 0
                For Each mc In mcs
                    strOrigiNo = mc.Groups("PARA_NO").Value
                    strParagraph = mc.Value
                    ' A marker that does not parse, for example one with too many digits for
                    ' Integer, falls through to the error branch like any out-of-order number.
                    If Integer.TryParse(strOrigiNo, intNo) AndAlso intNo = intNoLast + 1 Then
                        '正しい段落番号
                        lstCheckedPGNo.Add(strParagraph)
                        intNoLast += 1
                        Continue For
                    End If
                    ' Example: 【0001】【0002】【0002】 reports the second 【0002】 as a duplicate, while
                    ' 【0001】【0003】 reports 【0003】 as out of order. The text comparison uses the
                    ' marker exactly as written.
                    If lstCheckedPGNo.Contains(strParagraph) Then
                        '重複
                        strErr = clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strParagraph)
                    Else
                        '順序エラー
                        strErr = clsUtil_CW.GetStringFormat("{0}的顺序不正确。", strParagraph)
                    End If
                    strErr = clsUtil_CW.GetStringFormat("{0}" & vbCrLf & "（中断以后的顺序检查。）", strErr)
                    m_dtc.AddWarn("SPECIFICATION", strOrigiNo, strParagraph, DataCheckWarn.CHECK_TYPE.Format _
                                            , DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, strErr, Nothing, Nothing, False)
                    ' Only the first break in the sequence is reported; later markers are not
                    ' checked. The appended message line states this.
                    Exit For
                Next
            End If

            'テキストを取得
            strTxtFix = strText
            blnExistFormName = False

            '形態の見出しがなく実施例の見出しがある場合、実施例の前に形態の見出しを補う
            dr = (From r As DataRow In modAddInDBMng_StartUpCW.m_dtDocKeyword.Rows
                  Where r("DOC_ID") = "SPECIFICATION" AndAlso r("ID") = "FORM"
                  Order By DirectCast("" & r("KEYWORD"), String).Length Descending).ToArray()
            ' The FORM heading keywords are sorted longest first. The insertion below happens only
            ' when a FORM pattern exists and no FORM heading occurs anywhere in the text.
            strPattern = GetKeyWordPattern(dr, False)
            If strPattern <> "" AndAlso Not Regex.IsMatch("" & strText, strPattern) Then
                dr = (From r As DataRow In modAddInDBMng_StartUpCW.m_dtDocKeyword.Rows
                      Where r("DOC_ID") = "SPECIFICATION" AndAlso (r("ID") = "EXAMPLE" OrElse r("ID") = "EXAMPLE_NO")
                      Order By DirectCast("" & r("KEYWORD"), String).Length Descending).ToArray()
                strPattern = GetKeyWordPattern(dr, False)
                If strPattern <> "" Then
                    ' Only the first example heading matters. Its exact text is kept in
                    ' strFormName and later becomes the FORM item's display name.
                    mc = Regex.Match("" & strText, strPattern)
                    If mc.Success Then
                        strFormName = mc.Value
                        dr = (From r As DataRow In modAddInDBMng_StartUpCW.m_dtFormName.Rows
                              Where r("IS_TOKKYO") = clsUtil_CW.ConvBlnToStr(blnIsTokkyo)).ToArray()
                        If dr.Length > 0 Then
                            ' Uses the first form-name row for the current patent/utility type; if
                            ' there is none, no heading is inserted and blnExistFormName stays
                            ' False.
                            strFormName_AfterFix = "【" & dr(0).Item("NAME") & "】"
                            ' Replaces only the first occurrence, inserting "【NAME】" plus a line
                            ' feed before it. Example: "...【<example heading>】..." becomes
                            ' "...【NAME】" & vbLf & "【<example heading>】...". Only strTxtFix is
                            ' changed; strText keeps the original.
                            strTxtFix = Replace(strTxtFix, strFormName, strFormName_AfterFix & vbLf & strFormName, 1, 1)
                            blnExistFormName = True
                        End If
                    End If
                End If
            End If

            ' Item extraction works on strTxtFix, so an inserted FORM heading becomes a real FORM
            ' item that contains the example section.
            lstItemData = GetItemData("SPECIFICATION", "DOC_SPECIFICATION", strTitle, strTxtFix, m_dtc, lstNGWords)

            'NOのみのパラグラフ番号で格納されたアイテムをいったん除外する
            lstItemDataExceptNo = lstItemData.FindAll(Function(x As PSItemData) x.ChildItemList.Count = 0 AndAlso Not x.ID = "FIGURE_NO")

            '書類本文が空白でなく、かつアイテムとして抽出できなかったとき
            If Not strText = "" Then
                ' AndAlso binds tighter than OrElse, so this reads as (inserted heading and at
                ' most one such item) or no such item at all. In either case the whole cleaned
                ' text is added as a single FORM item.
                If blnExistFormName AndAlso lstItemDataExceptNo.Count <= 1 OrElse lstItemDataExceptNo.Count = 0 Then
                    lstItemData.Add(New PSItemData("SPECIFICATION", "FORM", strTitle, strText, ""))
                End If
            End If

            '一件でも取得できている項目があれば書類全体を警告する警告は削除する
            If blnExistFormName AndAlso Not m_dtc Is Nothing Then
                Dim warn As DataCheckWarn = m_dtc.WarnList.Find(Function(x As DataCheckWarn) x.WarnType = DataCheckWarn.WARN_TYPE.IsTokkyo AndAlso x.ItemID = "FORM")
                If Not warn Is Nothing Then
                    m_dtc.WarnList.Remove(warn)
                End If
            End If

            '20161226 add		欠落項目の警告
            If blnChkDoc AndAlso Not lstItemData.Exists(Function(x As PSItemData) x.ID = "TITLE") Then
                ' Looks up the display name of the TITLE item so the warning names the missing
                ' heading.
                strNoKey = hashItemName.Item("TITLE")
                m_dtc.AddWarn("SPECIFICATION", "TITLE", strNoKey, DataCheckWarn.CHECK_TYPE.NoData, DataCheckWarn.MEDIUM_TYPE.Both _
                     , DataCheckWarn.WARN_TYPE.NoData, clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", strNoKey), Nothing, Nothing, False)
            End If


            '条項目ごとのチューニング
            For Each pd As PSItemData In lstItemData
                ' strText is reused for each item's text from here on. It is written back to
                ' pd.Text only in the SIGN, PATENT_DOC_NO, NOT_PATENT_DOC_NO and FIELD-group
                ' cases, so other items keep their original text.
                strText = pd.Text
                If blnRemoveParagraphNo Then
                    '段落番号の削除
                    strPattern = "【\d{4,}】\s*"
                    ' Removes each paragraph marker together with any whitespace after it, so the
                    ' body text joins directly onto the previous content.
                    strText = Regex.Replace("" & strText, strPattern, "")
                End If
                If Not pd.ID = "FIGURE" Then
                    '20170216 added clsPatStory_DocCommon_CW.SpecificationData.GetSpecificationItemData()に図面の符号の説明以外のすべての項目に関して図面の進化をチェック
                    mc = Regex.Match("" & strText, "【图[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*】")
                    If mc.Success Then
                        '図面文字列以降は削除する
                        strText = Left(strText, mc.Index)
                    End If
                End If
                Select Case pd.ID
                    Case "FIGURE"
                        For Each pdd As PSItemData In pd.ChildItemList
                            ' Children without a figure number are skipped entirely and produce
                            ' neither a check nor a figure-explanation entry.
                            If Not pdd.No = "" Then
                                '特許出願データ用に図面番号チェック
                                strNo = pdd.No
                                If blnChkDoc AndAlso CheckImageNo(strNo, strErr, "附图号") <> IMAGE_NO_CHECK_LEVEL.Ok Then
                                    ' The warning key joins the item ID and the figure number with
                                    ' a tab, so each figure gets its own entry in the check
                                    ' results.
                                    m_dtc.AddWarn("SPECIFICATION", pd.ID + vbTab + pdd.No, pd.ItemName _
                                                    , DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both _
                                                    , DataCheckWarn.WARN_TYPE.Others, strErr, "【附图" & pdd.No & "】", Nothing, False)
                                End If

                                ' Uses the child's own text, not the truncated parent text, and
                                ' passes it through the same three cleanup steps used for the
                                ' other items.
                                strText = pdd.Text
                                strText = RemoveUnnecessaryNewLine(strText, False)
                                strText = RemovUunnecessaryBracketLine("SPECIFICATION", pd.ID, strText)
                                strText = PrepareText(strText, False)
                                With pdd
                                    m_lstFigExpData.Add(New PSItemData(.DocID, "FIGURE_EXPLAIN", .ItemName, strText, strNo))
                                End With
                            End If
                        Next

                    Case "PATENT_DOC_NO", "NOT_PATENT_DOC_NO"
                        If blnChkDoc Then
                            '特許番号が入っている可能性あり、チェック
                            If lstItemData.Exists(Function(x As PSItemData) x.ID = "PATENT_DOC_NO") AndAlso pd.ID = "PATENT_DOC_NO" AndAlso Not lstItemData.Exists(Function(x As PSItemData) x.ID = "NOT_PATENT_DOC_NO") Then
                                ''外国での特許番号の後に特許でない刊行物のタグがないことをチェック
                            ElseIf pd.ID = "NOT_PATENT_DOC_NO" AndAlso lstItemData.Exists(Function(x As PSItemData) x.ID = "PATENT_DOC_NO") Then
                                'チェック項目なし
                            End If
                        End If
                        ' The patent-document items get one extra step: the text is also trimmed
                        ' after PrepareText.
                        strText = RemoveUnnecessaryNewLine(strText, False)
                        strText = RemovUunnecessaryBracketLine("SPECIFICATION", pd.ID, strText)
                        strText = PrepareText(strText, False)
                        strText = Trim(strText)
                        pd.Text = strText
                    Case "SIGN"
                        '署名
                        strText = RemovUunnecessaryBracketLine("SPECIFICATION", pd.ID, strText)
                        ' The signature skips RemoveUnnecessaryNewLine, so its line breaks are
                        ' preserved before PrepareText.
                        strText = PrepareText(strText, False)
                        pd.Text = strText
                    Case "FIELD", "BACKGROUND", "SUBJECT", "METHOD", "FORM", "EFFECT", "INDUSTRY", "ARRAY_TABLE"
                        '技术领域，现有技术, 发明内容等
                        strText = RemovUunnecessaryBracketLine("SPECIFICATION", pd.ID, strText)
                        ' Only this group passes True to PrepareText; all other callers in this
                        ' method pass False.
                        strText = PrepareText(strText, True)
                        pd.Text = strText
                End Select
                ' Every extracted item is stored whether or not it matched a case, and FIGURE is
                ' stored with its text unchanged.
                m_lstItemData.Add(pd)
            Next
            If blnExistFormName Then
                ' The FORM item and all its warnings are renamed to the example heading text found
                ' earlier, so the user sees the heading that actually appears in the document.
                Dim ps As PSItemData = m_lstItemData.Find(Function(x As PSItemData) x.ID = "FORM")
                If Not ps Is Nothing Then
                    '項目名称を設定
                    ps.ItemName = strFormName
                End If
                If Not m_dtc Is Nothing Then
                    'チェック結果名称を変更
                    Dim lstWarn As List(Of DataCheckWarn) = m_dtc.WarnList.FindAll(Function(x As DataCheckWarn) x.ItemID = "FORM")
                    For Each dc As DataCheckWarn In lstWarn
                        dc.ItemName = strFormName
                    Next
                End If
            End If

        End Sub

    End Class
End Class

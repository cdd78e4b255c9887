' Holds two parts of a partial document class. ApplicationData gets row defaults, a newline-joined
' list of letter numbers, a fee calculation and renumbering of agent rows. SpecificationData
' builds itself entirely in its constructor: GetSpecificationItemData cleans the raw text, works
' out the document type and title, optionally checks empty and out-of-order paragraph numbers,
' adds a heading when no FORM keyword is present, and splits the text into items through
' GetItemData. It then fills the item and figure-explanation lists. The read-only properties only
' expose what that single pass stored.
Imports System.Text.RegularExpressions
Imports PatStoryCW.clsPatStory_DocCommon_CW.DataCheckWarn

Partial Public Class clsPatStory_DocCommon_CW

#Region "ApplicationData"
	Partial Public Class ApplicationData

		'列の型に合わせた初期値を持つ新しい行を返す
		Private Function GetDefaultNewRow(ByVal dt As DataTable) As DataRow
			' String columns get an empty string and every other column gets the Integer 0, so the
			' row has no DBNull values before the caller fills it.
			Dim row As DataRow = dt.NewRow()
			Dim col As DataColumn
			For Each col In dt.Columns
				If col.DataType Is GetType(String) Then
					row(col.ColumnName) = ""
				Else
					row(col.ColumnName) = 0
				End If
			Next
			Return row
		End Function

		'書簡番号を改行区切りで追加する
		Private Sub AppendLetterNo(ByVal strNo As String)
			' The separator is added only when text already exists, so there is never a leading
			' line break; "" then " B " gives "B", and a later "C" gives "B" & vbCrLf & "C".
			If m_strLetterNos <> "" Then m_strLetterNos &= vbCrLf
			m_strLetterNos &= Trim(strNo)
		End Sub

		'出願料金を計算する
		Public Shared Function CalcFee(ByVal blnIsTokkyo As Boolean, ByVal intClaimCnt As Integer, _
									   Optional ByVal blnInsertComma As Boolean = False) As String
			Dim decFee As Decimal
			' When blnIsTokkyo is set the fee is a flat 14000 and the claim count is ignored.
			' Otherwise, for example, 5 claims gives 14000 + (2100 + 500) * 3 = 21800, returned as
			' "21800" or, with blnInsertComma, "21,800".
			If blnIsTokkyo Then
				decFee = 14000
			Else
				decFee = 14000 + (2100 + intClaimCnt * 100) * 3
			End If

			Dim strFormat As String
			If blnInsertComma Then
				strFormat = "#,##0"
			Else
				strFormat = "0"
			End If
			Return Format(decFee, strFormat)
		End Function

		'代理人情報を並べ替え、IDXを振り直す
		Private Sub SortdtAgentInfoTable()
			Dim drs() As DataRow
			Dim drNew As DataRow
			' Clone copies only the schema, so the rebuilt table starts empty and gets the sorted
			' rows in order.
			Dim dtNew As DataTable = m_dtAgentInfo.Clone()
			' An empty filter selects every row, sorted by IS_APPOINT and then by the old IDX.
			drs = m_dtAgentInfo.Select("", "IS_APPOINT, IDX")
			Dim strColName As String
			Dim col As DataColumn
			For i As Integer = 0 To drs.Length - 1
				drNew = dtNew.NewRow()
				For Each col In dtNew.Columns
					strColName = col.ColumnName
					If strColName = "IDX" Then
						' IDX is rewritten as the 1-based position in the sorted order; two rows
						' with IDX 3 and 7 in the same IS_APPOINT group become 1 and 2.
						drNew(strColName) = i + 1
					Else
						drNew(strColName) = drs(i)(strColName)
					End If
				Next
				dtNew.Rows.Add(drNew)
			Next
			' AcceptChanges marks the copied rows as Unchanged before the new table replaces the
			' field.
			dtNew.AcceptChanges()
			m_dtAgentInfo = dtNew
		End Sub

	End Class
#End Region

#Region "SpecificationData"
	Partial Public Class SpecificationData
		Private m_lstItemData As New List(Of PSItemData)
		Private m_lstFigExpData As New List(Of PSItemData)
		Private m_strPatentName As String = ""
		Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None
		''' <summary>
		''' Set only when the document check runs; otherwise it stays Nothing and CheckResult
		''' returns Nothing.
		''' </summary>
		Private m_dtc As DataCheck = Nothing
		Private m_blnExistParagraphNo As Boolean

		Private m_strDocTitle As String = ""
		''' <summary>
		''' Filled only when no title is found in the text; it then holds the generic document name.
		''' </summary>
		Private m_strDocTitleTMP As String = ""
		Private m_strText As String

		Public Sub New(ByVal strText As String, ByVal blnRemoveParagraphNo As Boolean, _
					   Optional ByVal blnChkDoc As Boolean = False, Optional ByVal lstNGWords As List(Of String) = Nothing)
			GetSpecificationItemData(strText, blnRemoveParagraphNo, blnChkDoc, lstNGWords)
		End Sub

		'***********
		'■  プロパティ
		'***********
		'特許名
		Public ReadOnly Property PatentName() As String
			Get
				Return m_strPatentName
			End Get
		End Property

		'文書タイトル
		Public ReadOnly Property Title() As String
			Get
				Return m_strDocTitle
			End Get
		End Property

		'■  文書タイトル（段落テキスト未設定時は自動生成）
		Public ReadOnly Property TitleTmp() As String
			Get
				Return m_strDocTitleTMP
			End Get
		End Property

		'■  文書テキスト（タグクリア、文字コードデコード済み）
		Public ReadOnly Property Text() As String
			Get
				Return m_strText
			End Get
		End Property
		'***********
		'***********

		'特実区分
		Public ReadOnly Property TokuJitsuType() As TOKU_JITSU_TYPE
			Get
				Return m_typTokuJitsu
			End Get
		End Property

		'項目リスト
		Public ReadOnly Property SpecificationItemList() As List(Of PSItemData)
			Get
				Return m_lstItemData
			End Get
		End Property

		'図の説明のリスト
		Public ReadOnly Property FigureExplanationList() As List(Of PSItemData)
			Get
				Return m_lstFigExpData
			End Get
		End Property

		'チェック結果（DataCheck.Warnリスト）
		Public ReadOnly Property CheckResult() As DataCheck
			Get
				Return m_dtc
			End Get
		End Property

		' 段落番号付きの判定を返す
		'　(段落番号クリアONまたは段落番号なしの場合は False)
		Public ReadOnly Property ExistParagraphNo() As Boolean
			Get
				Return m_blnExistParagraphNo
			End Get
		End Property

		Private Sub GetSpecificationItemData(ByVal strText As String, ByVal blnRemoveParagraphNo As Boolean, _
											 ByVal blnChkDoc As Boolean, ByVal lstNGWords As List(Of String))

			' 項目データ（親 or 子項目）を作成し順にm_lstItemDataに追加

			'出現した段落番号のリスト
			Dim slst As New List(Of String)

			'警告メッセージ
			Dim strMsg As String = ""

			'附図番号
			Dim strDefo As String = ""

			'項目名をキーに表示名を返す
			Dim hsh As Hashtable = Nothing

			'冒頭の見出しキーワード
			Dim strHeadKeyWord As String = ""

			Dim mch As Match
			Dim mc As MatchCollection
			Dim strItemName As String
			Dim strPattern As String

			' Tags are removed and lines trimmed before HTML entities are decoded, so decoded
			' characters such as angle brackets are not removed as tags.
			strText = clsUtil_CW.RemoveTextTag(strText, True)
			strText = System.Web.HttpUtility.HtmlDecode(clsUtil_CW.TrimMultiLine(strText))

			'***********
			'■  Beginプロパティセット
			'***********
			m_strText = strText
			'***********
			'■  Endプロパティセット
			'***********

			m_blnExistParagraphNo = (blnRemoveParagraphNo = False _
									 AndAlso Regex.IsMatch("" & strText, "【(?<PARA_NO>\d{4,})】"))


			m_typTokuJitsu = CheckTokuJitsuKeyWord("SPECIFICATION", strText)
			Dim blnTokkyo As Boolean = IsTokkyoType(m_typTokuJitsu)

			'■文書タイトルの取得
			Dim strDocTitle As String = GetDocTitle("SPECIFICATION", strText, m_strDocTitle)
			' When the text has no title, the generic specification name is used as the item title
			' and also kept as the temporary title.
			If strDocTitle = "" Then
				strDocTitle = clsPatStory_Common_CW_BL.GetSimpleDocName("SPECIFICATION")
				'***********
				'■  仮タイトルプロパティセット
				'***********
				m_strDocTitleTMP = strDocTitle
				'***********
				'■  仮タイトルプロパティセット
				'***********
			End If

			Dim strSQL As String
			Dim drs() As DataRow
			Dim strKeyWordPattern As String
			' The item-name table hsh is built only in this branch. The TITLE check further down
			' also runs only when blnChkDoc is set.
			If blnChkDoc Then		   '書類チェックを行う場合

				m_dtc = New DataCheck(blnTokkyo)
				hsh = ItemNameHash(blnTokkyo)

				strSQL = "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SPECIFICATION", False) & " AND DATA_ALIGN = " & 1 & _
						 " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual("DOC_SPECIFICATION", True) & _
						 " AND ID " & clsUtil_CW.ConvSQLChar_WhereEqual("TITLE", True)
				drs = m_dtDocItem.Select(strSQL)

				' Builds an IN list of the item IDs just selected. These IDs limit which keywords
				' count as a heading after a paragraph number in the empty-paragraph check.
				Dim strDocListItems As String = " IN ("
				For i As Integer = 0 To drs.Length - 1
					If i > 0 Then strDocListItems &= ","
					strDocListItems &= clsUtil_CW.ConvSQLChar("" & drs(i)("ID"))
				Next
				strDocListItems &= ")"

				strSQL = "DOC_ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SPECIFICATION", False) & " AND APP_ITEM " & _
						  clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False) & " AND ID " & strDocListItems


				'内容が空の段落のチェック
				drs = m_dtDocKeyword.Select(strSQL)
				strKeyWordPattern = GetKeyWordPattern(drs, False)
				' A paragraph number followed only by whitespace and then a keyword heading or
				' another paragraph number is reported as empty; "【0005】" followed directly by
				' "【0006】" warns on 【0005】.
				strPattern = "(?<PARAGRAPH>【(?<PARA_NO>\d{4,})】)\s*(" & strKeyWordPattern & "|【\d{4,}】)"
				mc = Regex.Matches("" & strText, strPattern)
				For Each mch In mc
					Dim strParaNo As String = mch.Groups("PARA_NO").Value
					Dim strParagraph As String = mch.Groups("PARAGRAPH").Value
					m_dtc.AddWarn("SPECIFICATION", strParaNo, strParagraph, CHECK_TYPE.NoData, _
								  MEDIUM_TYPE.Both, WARN_TYPE.NoData, clsUtil_CW.GetStringFormat("段落{0}的内容为空。", New String() {strParagraph}), _
								  Nothing, Nothing, False)
				Next

				'段落番号の順序のチェック
				'段落番号の間違いを補正できないので、最初に間違いを見つけるだけ

				strPattern = "【(?<PARA_NO>\d{4,})】"
				mc = Regex.Matches("" & strText, strPattern)
				Dim intNo As Integer = 0
				For Each mch In mc
					Dim strMatch As String = mch.Value
					Dim strParaNo As String = mch.Groups("PARA_NO").Value
					Dim intVal As Integer
					' Numbers are expected to run 1, 2, 3 in order. The first number that breaks
					' this, or that does not fit in an Integer, raises one warning and ends the
					' check.
					If Integer.TryParse(strParaNo, intVal) = False OrElse intVal <> intNo + 1 Then
						' A repeat of a number already seen gets the duplicate message;
						' "【0001】【0002】【0002】" reports 【0002】 as duplicated, while "【0001】【0003】"
						' reports 【0003】 as out of order.
						If slst.Contains(strMatch) Then
							strMsg = clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", New String() {strMatch})
						Else
							strMsg = clsUtil_CW.GetStringFormat("{0}的顺序不正确。", New String() {strMatch})
						End If

						strMsg = clsUtil_CW.GetStringFormat("{0}" & vbCrLf & "（中断以后的顺序检查。）", New String() {strMsg})
						m_dtc.AddWarn("SPECIFICATION", strParaNo, strMatch, CHECK_TYPE.FORMAT, _
									  MEDIUM_TYPE.BOTH, WARN_TYPE.OTHERS, strMsg, Nothing, Nothing, False)
						Exit For
					End If
					slst.Add(strMatch)
					intNo += 1
				Next
			End If

			'***************************************************
			' FORMのキーワードがない場合、冒頭に見出しを補う
			'***************************************************
			Dim strAddTitle As String = strText
			Dim blnIsTitleAdded As Boolean = False

			'-- Begin 2015/03/09
			Dim dtr() As DataRow = (From r As DataRow In m_dtDocKeyword.Rows Where r("DOC_ID") = "SPECIFICATION" AndAlso r("ID") = "FORM" Order By CStr("" & r("KEYWORD")).Length Descending).ToArray()
			strKeyWordPattern = GetKeyWordPattern(dtr, False)
			' Runs only when FORM keywords exist and none matches. The EXAMPLE and EXAMPLE_NO
			' keywords are then tried, with the longest keywords first.
			If strKeyWordPattern <> "" AndAlso Regex.IsMatch("" & strText, strKeyWordPattern) = False Then
				'上記パターンにマッチしないなら、条件を緩める
				dtr = (From r As DataRow In m_dtDocKeyword.Rows Where r("DOC_ID") = "SPECIFICATION" AndAlso (r("ID") = "EXAMPLE" OrElse r("ID") = "EXAMPLE_NO") Order By CStr("" & r("KEYWORD")).Length Descending).ToArray()
				strKeyWordPattern = GetKeyWordPattern(dtr, False)
				If strKeyWordPattern <> "" Then
					Dim mtchHead As Match = Regex.Match("" & strText, strKeyWordPattern)
					If mtchHead.Success Then
						strHeadKeyWord = mtchHead.Value

						' The first form name that contains the matched keyword supplies the
						' heading text.
						dtr = (From r As DataRow In m_dtFormName.Rows Where CStr(r("NAME")).IndexOf(strHeadKeyWord) >= 0).ToArray()

						If dtr.Length > 0 Then
							Dim strTitle As String = "【" & dtr(0)("NAME") & "】"

							'キーワードの前に見出しを挿入
							strAddTitle = Replace(strAddTitle, strHeadKeyWord, strTitle & vbLf & strHeadKeyWord, 1, 1)
							blnIsTitleAdded = True
						End If
					End If
				End If
			End If
			'-- End 2015/03/09


			'***************************************************
			' 項目の設定（子項目は親項目のChildItemLIstに追加）
			'***************************************************
			Dim itmlst As List(Of PSItemData) = GetItemData(
				"SPECIFICATION", "DOC_SPECIFICATION", strDocTitle, strAddTitle, m_dtc, lstNGWords)

			' Counts leaf items other than FIGURE_NO to decide whether the text was split into
			' real items.
			Dim listItem As List(Of PSItemData) = itmlst.FindAll(Function(x As PSItemData) x.ChildItemList.Count = 0 AndAlso x.ID <> "FIGURE_NO")
			If strText <> "" Then		 'strTextは元データ（GetItemData引数であるstrAddTitleは補正済み）
				' The whole original text is added as one FORM item when nothing was split out, or
				' when a heading was added and at most one leaf item exists.
				If (blnIsTitleAdded AndAlso listItem.Count <= 1) OrElse listItem.Count = 0 Then
					itmlst.Add(New PSItemData("SPECIFICATION", "FORM", strDocTitle, strText, ""))
				End If
			End If

			'*******************************************
			'　警告の整理
			'*******************************************

			If blnIsTitleAdded AndAlso Not m_dtc Is Nothing Then
				' Only the first IsTokkyo warning on the FORM item is removed when the heading was
				' added here.
				Dim warn As DataCheckWarn = m_dtc.WarnList.Find(Function(x As DataCheckWarn) x.WarnType = WARN_TYPE.IsTokkyo AndAlso x.ItemID = "FORM")
				If warn IsNot Nothing Then
					m_dtc.WarnList.Remove(warn)

				End If
			End If

			' 「TITLE」の項目が記載されているかチェックする
			If blnChkDoc AndAlso itmlst.Exists(Function(x As PSItemData) x.ID = "TITLE") = False Then
				strItemName = hsh("TITLE")
				m_dtc.AddWarn("SPECIFICATION", "TITLE", strItemName, _
							 CHECK_TYPE.NoData, MEDIUM_TYPE.Both, WARN_TYPE.NoData, _
							 clsUtil_CW.GetStringFormat("项""{0}""尚未描述。", New String() {strItemName}), _
							 Nothing, Nothing, False)
			End If


			'*******************************************
			' チェックと加工
			' 各項目の文章を加工します。
			'*******************************************
			For Each item As PSItemData In itmlst
				' For IDs not matched by the Select Case below, the edited strText1 is discarded,
				' so their Text keeps the paragraph numbers and figure headings.
				Dim strText1 As String = item.Text

				'段落番号を除去
				If blnRemoveParagraphNo Then
					strPattern = "【\d{4,}】\s*"
					strText1 = Regex.Replace("" & strText1, strPattern, "")
				End If

				'図の見出し以降を除去
				If item.ID <> "FIGURE" Then
					Dim m As Match
					m = Regex.Match("" & strText1, "【图[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*】")
					If m.Success Then
						' Cuts the text at the first figure heading, so "说明【图1】…" keeps only "说明".
						strText1 = Left(strText1, m.Index)
					End If
				End If

				Select Case item.ID
					Case "FIGURE"
						For Each item2 As PSItemData In item.ChildItemList
							'附図番号が空ならスキップ
							If item2.No = "" Then Continue For
							strDefo = item2.No
							' The warning uses the message that CheckImageNo left in strMsg, and
							' its item key joins the figure ID and number with a tab.
							If blnChkDoc AndAlso CheckImageNo(strDefo, strMsg, "附图号") <> IMAGE_NO_CHECK_LEVEL.OK Then
								m_dtc.AddWarn("SPECIFICATION", item.ID & vbTab & item2.No, item.ItemName, _
											  CHECK_TYPE.FORMAT, MEDIUM_TYPE.BOTH, WARN_TYPE.OTHERS, strMsg, "【附图" & item2.No & "】", _
											  Nothing, False)
							End If

							strText1 = item2.Text
							strText1 = RemoveUnnecessaryNewLine(strText1, False)
							strText1 = RemovUunnecessaryBracketLine("SPECIFICATION", item.ID, strText1)
							strText1 = PrepareText(strText1, False)

							With item2
								m_lstFigExpData.Add(New PSItemData(.DocID, "FIGURE_EXPLAIN", .ItemName, strText1, strDefo))
							End With
						Next
					Case "PATENT_DOC_NO", "NOT_PATENT_DOC_NO"
						strText1 = RemoveUnnecessaryNewLine(strText1, False)
						strText1 = RemovUunnecessaryBracketLine("SPECIFICATION", item.ID, strText1)
						strText1 = PrepareText(strText1, False)
						strText1 = Trim(strText1)
						item.Text = strText1
					Case "SIGN"
						strText1 = RemovUunnecessaryBracketLine("SPECIFICATION", item.ID, strText1)
						strText1 = PrepareText(strText1, False)
						item.Text = strText1
					Case "FIELD", "BACKGROUND", "SUBJECT", "METHOD", "FORM", "EFFECT", "INDUSTRY", "ARRAY_TABLE"
						strText1 = RemovUunnecessaryBracketLine("SPECIFICATION", item.ID, strText1)
						' Only these body sections call PrepareText with True; the document-number
						' and sign sections call it with False.
						strText1 = PrepareText(strText1, True)
						item.Text = strText1
				End Select
				' Every item is kept, including FIGURE, whose own Text is never rewritten.
				m_lstItemData.Add(item)
			Next

			'-- Begin 2015/03/09
			If blnIsTitleAdded = True Then
				'項目名に付けられた【】を外す
				Dim item As PSItemData = m_lstItemData.Find(Function(x) x.ID = "FORM")
				' The inserted heading is replaced by the matched keyword as the name of the first
				' FORM item, and the NotInNewClaim warnings get the same name.
				If item IsNot Nothing Then item.ItemName = strHeadKeyWord

				'警告の項目名も【】を外す
				If m_dtc IsNot Nothing Then
					Dim list As List(Of DataCheckWarn) = m_dtc.WarnList.FindAll(Function(x) x.WarnType = DataCheckWarn.WARN_TYPE.NotInNewClaim)
					For Each warn As DataCheckWarn In list
						warn.ItemName = strHeadKeyWord
					Next
				End If
			End If
			'-- End 2015/03/09

		End Sub


	End Class
#End Region

End Class

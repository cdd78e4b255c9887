' Finds the sign-explanation section of a text and works out how its signs are separated, and it
' also checks figure image-ID entries. SignExplainInfo.SetInit strips tags and numbered 【n】
' markers and cuts out the text after a SIGN keyword. It normalizes spacing and punctuation, then
' counts the delimiters around each sign token to choose the most frequent ones. SetSignNameList
' reads the fields SetInit wrote, so it must run after it. FigureDocCheckForN builds one
' ImageIDInfoForN per figure entry, with all warnings going to one shared DataCheck, then checks
' the figures' order, duplicates, project numbers and leftover text.
Option Explicit On

Imports System.Linq
Imports System.Text.RegularExpressions
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL
Imports AddInDBMng_CW.modAddInDBMng_StartUpCW

Partial Public Class clsPatStory_DocCommon_CW

	Partial Public Class SignExplainInfo

#Region "◆SET処理"
		''' <summary>
		''' Writes m_strOrgText, m_strSignExpText, both separator fields and m_lstSeparator. Each
		''' early Return leaves any field not yet written unchanged.
		''' </summary>
		Private Sub SetInit(strText As String, blnConvertToWideChar As Boolean)

			Dim dicCountEachSeparator As New Dictionary(Of String, Integer)
			Dim dicCountSignNameSeparator As New Dictionary(Of String, Integer)

			'タグ削除
			Dim strChangedText As String = Regex.Replace("" & strText, "<[^>]+>", "")
			' Numbered markers such as 【0012】 are removed so that they do not end the section
			' match below, which stops at the next 【.
			strChangedText = Regex.Replace("" & strChangedText, Regex.Escape("【") & "\d+" & Regex.Escape("】"), "")

			' 制御符号、記号符号を判定するキーワード設定
			Dim drwSign() As DataRow
			Dim strDeli As String

			' Keywords from the SIGN rows are joined as-is into an alternation, so they are read
			' as regex syntax, not literal text.
			drwSign = m_dtDocKeyword.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SIGN", False))
			Dim strMatchString As String = ""
			For Each drwRow As DataRow In drwSign

				If strMatchString <> "" Then
					strMatchString &= "|"
				End If
				strMatchString &= drwRow.Item("KEYWORD")
			Next

			' With no SIGN keywords there is nothing to search for, so no field is set.
			If strMatchString = "" Then Return

			'================================================================================================
			'符号説明部分を抽出する
			'================================================================================================
			strMatchString = "(" & strMatchString & ")" & "([\s\S]*?)" & "(" & Regex.Escape("【") & "|" & "$)"

			' 符号説明部分を抽出する
			Dim mtc As Match = Regex.Match("" & strChangedText, strMatchString)

			If mtc.Success = False Then Return

			' Group 2 is the lazily matched text after the keyword, up to the first following 【 or
			' the end of the text.
			strChangedText = mtc.Groups(2).Value

			' 符号説明部分から不要な空行を削除する
			strChangedText = clsUtil_CW.TrimMultiLine(strChangedText)

			' A section that is only blank lines stops here, before m_strOrgText is written.
			If strChangedText = "" Then Return

			' m_strOrgText keeps the trimmed section before any normalization below.
			m_strOrgText = strChangedText

			' 読点直後の改行を除去し、かつ複数の改行を１つの改行に変換する
			strChangedText = Regex.Replace("" & strChangedText, "([､、,，])\n+", "$1")
			strChangedText = Regex.Replace("" & strChangedText, "\n+", vbLf)

			' 複数の全角スペースを１つの全角スペースに変換する
			strChangedText = Regex.Replace("" & strChangedText, Regex.Escape("　") & "+", "　")

			' 行頭にある全角スペースを削除する
			strChangedText = Regex.Replace("" & strChangedText, "(^|\n)" & Regex.Escape("　") & "+", "$1")

			' 記号の前後に半角、全角スペースがある場合、半角、全角スペースを削除する
			strChangedText = Regex.Replace("" & strChangedText, "[ 　]+([,、，・～]|[…])", "$1")
			strChangedText = Regex.Replace("" & strChangedText, "([,、，・～]|[…])[ 　]+", "$1")
			strChangedText = Regex.Replace("" & strChangedText, "[ 　]+([・;；:：…])", "$1")
			strChangedText = Regex.Replace("" & strChangedText, "([・;；:：…])[ 　]+", "$1")

			' 説明部分の最後の句点を削除する
			strChangedText = Regex.Replace("" & strChangedText, "[。｡]+\s*$", "")

			' m_strSignExpText is taken before ordinals are removed, so ListSignData parses the
			' text with them, and only separator detection sees the text without them.
			m_strSignExpText = strChangedText

			' 「第１」、「第一的」等の序数表現を除去する
			strChangedText = Regex.Replace("" & strChangedText, "第(\d+|[一二三四五六七八九十])的?", "")

			'================================================================================================
			'符号抽出部分から、各符号の間の区切り文字と、符号と符号名を隔てる区切り文字を抽出する処理
			'================================================================================================
			'（ただし、「請求項１、１２で表わされる～」の「１」は除く。）
			'(?<LEFT_DELI>^		:　文頭（何もキャプチャしない）だったら、対象の符号文字列の左側は区切り文字と見なす
			'|((?<LEFT_CHAR>	:　符号文字列の左側の文字（LEFT_CHAR）が
			'	([^A-Za-zＡ-Ｚａ-ｚ\d\(（\)）\-‐―－ー_＿\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]	:　英数字、日本語、ハイフン等ではなく
			'	|[・;；:：…]
			')\k<LEFT_CHAR>*	:　連続する同じ文字をまとめて区切り文字と見なす）
			'|\s	:　または直前がスペースだったら区切り文字と見なす
			'))
			For Each mtcDelim As Match In Regex.Matches("" & strChangedText, "(?<LEFT_DELI>^|((?<LEFT_CHAR>([^A-Za-zＡ-Ｚａ-ｚ\d\(（\)）\-‐―－ー_＿\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]|[・;；:：…]))\k<LEFT_CHAR>*|\s))[\(（]?[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*(([\(（,，､、・～]|乃至|以及|或者|或是|[或到从和与及至到])[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*)*[\)）]?(?<RIGHT_DELI>((?<RIGHT_CHAR>([^A-Za-zＡ-Ｚａ-ｚ\d\(（\)）\-‐―－ー_＿\p{IsHiragana}\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]|[・;；:：…]))\k<RIGHT_CHAR>*|\s)|$)")
				' Example: for "1、壳体\n2、盖", the first match gives LEFT_DELI "" (start) and
				' RIGHT_DELI "、". The next match starts at the \n and gives LEFT_DELI vbLf and
				' RIGHT_DELI "、". Chinese text is never a token, because tokens use only Latin,
				' Greek and digit characters.
				strDeli = "" & mtcDelim.Groups("LEFT_DELI").Value
				Dim strOtherDeli As String = "" & mtcDelim.Groups("RIGHT_DELI").Value

				AddSeparator(dicCountEachSeparator, strDeli)
				AddSeparator(dicCountSignNameSeparator, strOtherDeli)
			Next

			' The dictionary is non-empty exactly when at least one sign token matched. Otherwise
			' both separator fields stay as they were.
			If dicCountEachSeparator.Count > 0 Then
				'------------------------------------------------------------------------------------------------------------------------------------------------
				' 最多の繰り返し数の区切り文字を選択
				'------------------------------------------------------------------------------------------------------------------------------------------------
				' 複数の符号を区切る区切り文字が複数ある場合、繰り返し数が最も多い区切り文字を採用する
				m_strEachSignsSeparator = (From c As KeyValuePair(Of String, Integer) In dicCountEachSeparator Where c.Key <> "" Order By c.Value Descending Select c.Key).FirstOrDefault

				' The empty key, from a token at the end of the text, is allowed here but not for
				' the separator between signs. Ties go to whichever key the dictionary enumerates
				' first. In the example above the result is "、".
				m_strSignNameSeparator = (From c As KeyValuePair(Of String, Integer) In dicCountSignNameSeparator Order By c.Value Descending Select c.Key).FirstOrDefault

				' 各符号間の区切り文字がない場合、改行とする。
				If m_strEachSignsSeparator = "" Then
					' If the only key counted is "" (start of text), FirstOrDefault returns
					' Nothing. VB treats Nothing = "" as True, so the separator still becomes
					' vbLf.
					m_strEachSignsSeparator = vbLf
				End If

				'２番目の区切り文字は「符号と符号名を区切る文字」でありカンマ区切りのように「vbLf」にすることはありえないので、
				'もし繰り返し数が最も多い区切り文字が「改行」でも「全角スペース」を区切り文字とするようにする
				If m_strSignNameSeparator = vbLf Then
					m_strSignNameSeparator = "　"
				End If
			End If

		End Sub

		''' <summary>
		''' Uses the normalized text and separators that SetInit set. Entries flagged Err are
		''' dropped, and the rest are ordered by SignNumSortKey as (Sign, Explanation) pairs.
		''' m_blnReady is set even when the list is empty.
		''' </summary>
		Private Sub SetSignNameList()
			Dim clsData As New ListSignData(m_strSignExpText, m_strEachSignsSeparator, m_strSignNameSeparator, True)

			m_lstSignName_Org = clsData.OriginalSignNameList
			m_lstSignName_Separate = (
				From c In clsData.List.Where(Function(d) d.Err = False).OrderBy(Function(e) New SignNumSortKey(e.Sign)) Select New KeyValuePair(Of String, String)(c.Sign, c.Explanation)
			).ToList

			m_blnReady = True
		End Sub

		''' <summary>
		''' Counts how often each delimiter occurs, and also keeps m_lstSeparator as the distinct
		''' delimiters in first-seen order. That list includes "" and a half-width space, but not
		''' vbLf or a full-width space.
		''' </summary>
		Private Sub AddSeparator(dic As Dictionary(Of String, Integer), strDeli As String)
			If dic.ContainsKey(strDeli) Then
				dic(strDeli) += 1
			Else
				dic.Add(strDeli, 1)
			End If
			' 改行(\n)および全角スペースは区切り文字候補のリストに含めない
			If strDeli <> vbLf AndAlso strDeli <> "　" AndAlso Not m_lstSeparator.Contains(strDeli) Then
				m_lstSeparator.Add(strDeli)
			End If
		End Sub
#End Region

	End Class

	''' <summary>
	''' Read-only holder for a claim number, its whole text and its word list. The word list stays
	''' Nothing unless it is assigned.
	''' </summary>
	Private Class ClaimTextWordInfo
		' 請求項の請求項番号と、テキスト情報。
		' テキスト情報は文全体と、単語ごとの２つがある。

		Private m_intClaimNo As Integer
		Private m_strClaimText As String
		Private m_twlClaim As TextWordList = Nothing

#Region "◆GET"
		Public ReadOnly Property ClaimNo() As Integer
			Get
				Return m_intClaimNo
			End Get
		End Property

		Public ReadOnly Property ClaimText() As String
			Get
				Return m_strClaimText
			End Get
		End Property
		Public ReadOnly Property ClaimTextWordList() As TextWordList
			Get
				Return m_twlClaim
			End Get
		End Property
#End Region
	End Class

	''' <summary>
	''' Immutable holder whose three strings are set once in the constructor.
	''' </summary>
	Private Class SameItemID
		Private m_strID As String
		Private m_strKeyWord As String
		Private m_strIncludeOtherID As String

#Region "◆GET"
		Public ReadOnly Property ID As String
			Get
				Return m_strID
			End Get
		End Property
		Public ReadOnly Property KeyWord As String
			Get
				Return m_strKeyWord
			End Get
		End Property
		Public ReadOnly Property IncludeOtherID As String
			Get
				Return m_strIncludeOtherID
			End Get
		End Property
#End Region
		' 単語データの同一項目の情報を設定する。
		Public Sub New(strID As String, strKeyWord As String, strIncludeOtherID As String)
			m_strID = strID
			m_strKeyWord = strKeyWord
			m_strIncludeOtherID = strIncludeOtherID
		End Sub
	End Class

	''' <summary>
	''' The constructor runs every check at once. Callers then read the parsed entries and the
	''' warnings gathered in Warning.
	''' </summary>
	Public Class FigureDocCheckForN

#Region "図の有無に応じたデータチェック処理"

		' "PROJECT_IMAGE_NO"/"PROJECT_IMAGE_ID"のグループから図番号、図ID情報を取り出す。
		Public Const PROJECT_IMAGE_NO_GRP As String = "P_IMAGE_NO"
		''' <summary>
		''' These group names must match the named groups in PROJECT_IMAGE_ID_PTN and in
		''' ImageIDInfoForN's anchored pattern. For example, "【图1】＊ＩＭＧ［AB01］" yields number "1" and
		''' ID "AB01".
		''' </summary>
		Public Const PROJECT_IMAGE_ID_GRP As String = "P_IMAGE_ID"
		' "PROJECT_IMAGE_NO"グループで取り出されるべき図の番号に該当する文字列パターン。
		Public Const IMAGE_NO_PATTERN As String = "\d+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―]*"

		' 図ID模式パターン：半角数字1個が必須(図番号部分)。
		Public Const PROJECT_IMAGE_ID_PTN As String = "【图(?<P_IMAGE_NO>" & IMAGE_NO_PATTERN & ")】＊ＩＭＧ［(?<P_IMAGE_ID>[\dA-Za-zＡ-Ｚａ-ｚ]+)］"

		''' <summary>
		''' Passed to each ImageIDInfoForN, so per-entry warnings and whole-document warnings end up
		''' in one list.
		''' </summary>
		Private m_dtc As New DataCheck(True)
		Private m_lstInf As New List(Of ImageIDInfoForN)
		''' <summary>
		''' Only stored and exposed through ReqImages; the checks in this class do not read it.
		''' </summary>
		Private m_blnReqImages As Boolean

#Region "◆GET"
		Public ReadOnly Property ExistFigure As Boolean
			Get
				' True whenever any entry matched the pattern, even if every entry was flagged
				' Err.
				Return m_lstInf.Count > 0
			End Get
		End Property

		Public ReadOnly Property ImageIDInfoList() As List(Of ImageIDInfoForN)
			Get
				Return m_lstInf
			End Get
		End Property

		Public ReadOnly Property ReqImages As Boolean
			Get
				Return m_blnReqImages
			End Get
		End Property

		Public ReadOnly Property Warning As DataCheck
			Get
				Return m_dtc
			End Get
		End Property
#End Region

		Public Sub New(strFigDocText As String, blnReqImages As Boolean)
			SetInit(strFigDocText, blnReqImages)
		End Sub

		Private Sub SetInit(strFigDocText As String, blnReqImages As Boolean)

			m_blnReqImages = blnReqImages

			' The search is unanchored, so entries may appear anywhere in the text. Each match
			' value satisfies ImageIDInfoForN's anchored pattern, so its "not matched" branch is
			' not reached from here.
			Dim mtcColl As MatchCollection = Regex.Matches("" & strFigDocText, PROJECT_IMAGE_ID_PTN)
			Dim objImageIDInfo As ImageIDInfoForN
			Dim mtc As Match
			For Each mtc In mtcColl
				objImageIDInfo = New ImageIDInfoForN(mtc.Value, m_dtc)
				m_lstInf.Add(objImageIDInfo)
			Next

			If m_lstInf.Count > 0 Then
				Dim lstFigNo As List(Of String) = (From c In m_lstInf Select c.ImageNo).ToList
				Dim lstSortFigNo As List(Of String) = (
					From c In lstFigNo Order By New SignNumSortKey(c)
				).ToList

				Dim strLast As String = ""
				For i As Integer = 0 To lstSortFigNo.Count - 1
					Dim strMsg As String = ""
					' The numbers are compared position by position in document order against
					' sorted order. For 1,3,2 the sorted list is 1,2,3, so at index 1 the values
					' "3" and "2" differ and an order warning is raised for 图3. For 1,1,2 index 1
					' equals the previous value, which gives a duplicate warning.
					Dim strBeforeFigNo As String = lstFigNo(i)
					Dim strNowFigNo As String = lstSortFigNo(i)

					Dim strFigNo As String = "图" & strBeforeFigNo
					Dim strItem As String = "【" & strFigNo & "】"
					If strNowFigNo <> strBeforeFigNo Then
						strMsg = clsUtil_CW.GetStringFormat("{0}的顺序不正确。", strFigNo)
					ElseIf strNowFigNo = strLast Then
						strMsg = clsUtil_CW.GetStringFormat("""{0}""被输入为多数。", strFigNo)
					End If

					If strMsg <> "" Then
						AddWarn(strItem, clsUtil_CW.GetStringFormat("{0}" & vbNewLine & "（中断以后的顺序检查。）", strMsg), strBeforeFigNo)
						' Only the first problem is reported; checking stops there.
						Exit For
					End If
					strLast = strNowFigNo
				Next


				' Entries whose ID was too short keep ProjectNo "". That empty value counts as a
				' separate project number here.
				Dim lstPrjtNo As List(Of String) = (From c In m_lstInf Select c.ProjectNo).Distinct.ToList
				If lstPrjtNo.Count > 1 Then
					Dim strNO As String = ""
					For Each v In lstPrjtNo
						If strNO <> "" Then strNO &= ","
						strNO &= v
					Next
					AddWarn("附图 ", clsUtil_CW.GetStringFormat("记载了多个案件编号。" & vbNewLine & "（{0}）", strNO))
				End If

				'==================================================================================================
				'「附图 」の後の記載を検査する
				Dim strTMP As String = Regex.Replace("" & strFigDocText, PROJECT_IMAGE_ID_PTN, "")
				' Removing every well-formed entry and trimming leaves only foreign text. Empty
				' means the section holds nothing but entries.
				strTMP = clsUtil_CW.TrimMultiLine(strTMP)

				If strTMP <> "" Then
					' Only the text before the first whitespace is kept for the message; for
					' example, "abc def\nxyz" is shown as "abc".
					strTMP = Regex.Replace("" & strTMP, "\s[\s\S]*$", "")
					AddWarn("附图 ", clsUtil_CW.GetStringFormat("包含附图图像识别ID模式以外的字符串。" & vbNewLine & "（{0}）", strTMP))
				End If
			End If
		End Sub

		'---------------------------------------------------------------------------------------------------------------------------------
		'<概 要>																								<br/>	
		'•	警告情報リストに警告メッセージを追加する
		'---------------------------------------------------------------------------------------------------------------------------------
		Private Sub AddWarn(strItem As String, strMsg As String, Optional strNo As String = Nothing)
			m_dtc.AddWarn("FIGURE", "FIGURE", strItem, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, strMsg, strNo, Nothing, False)
		End Sub

#End Region

	End Class

	''' <summary>
	''' Parses one figure entry. Err is set whenever a warning is added to the caller's DataCheck,
	''' and ProjectNo stays "" on every path where the ID was too short or unmatched.
	''' </summary>
	Public Class ImageIDInfoForN

		Private m_blnErr As Boolean = False
		Private m_strText As String
		Private m_strNo As String
		Private m_strProjectNo As String = ""
		Private m_strImageFileID As String = ""
		Private m_blnIsMatchImageNo As Boolean = False

#Region "◆GET"
		Public ReadOnly Property Err As Boolean
			Get
				Return (m_blnErr)
			End Get
		End Property

		Public ReadOnly Property Text As String
			Get
				Return m_strText
			End Get
		End Property

		Public ReadOnly Property ImageNo As String
			Get
				Return m_strNo
			End Get
		End Property

		Public ReadOnly Property ProjectNo As String
			Get
				Return m_strProjectNo
			End Get
		End Property

		Public ReadOnly Property ImageFileID As String
			Get
				Return m_strImageFileID
			End Get
		End Property

		Public Function EqualNo(strNo As String) As Boolean
			Return (strNo = m_strNo)
		End Function
#End Region

#Region "◆初期設定"

		Public Sub New(strText As String, dtc As DataCheck)
			SetInit(strText, dtc)
		End Sub

		Private Sub SetInit(strText As String, dtc As DataCheck)
			m_strText = strText

			' strText内に、図ID模式が１つある。
			Dim mtc As Match = Regex.Match("" & m_strText, "^【图(?<P_IMAGE_NO>" & FigureDocCheckForN.IMAGE_NO_PATTERN & ")】＊ＩＭＧ［(?<P_IMAGE_ID>[\dA-Za-zＡ-Ｚａ-ｚ]+)］$")
			If mtc.Success Then
				m_strNo = mtc.Groups(FigureDocCheckForN.PROJECT_IMAGE_NO_GRP).Value
				Dim strItem As String = "【图" & m_strNo & "】"
				m_strImageFileID = clsUtil_CW.ConvNarrowChar(mtc.Groups(FigureDocCheckForN.PROJECT_IMAGE_ID_GRP).Value)
				' 図番号の長さ。
				Dim intNoLen As Integer = m_strNo.Length
				' The figure number is padded so its leading digits are at least two characters
				' long. The ID's tail of that length must equal it, and the rest is the project
				' number. For example, number "1" with ID "AB01" gives "01" = "01" and project
				' "AB". Number "12A" with ID "X12A" gives project "X".
				Dim strNo As String = m_strNo
				Dim mtcNoNo As Match = Regex.Match("" & m_strNo, "^\d+")

				' 図番号の先頭部分の数字が１桁の場合は先頭に0を付与する
				If mtcNoNo.Success Then
					' Only a single leading digit is padded: "1A" becomes "01A", while "10" stays
					' as it is.
					If mtcNoNo.Length = 1 Then
						' 先頭部分の数字が１ケタの場合は"0"を付ける
						intNoLen += 1
						strNo = "0" & strNo
					End If
				End If

				Dim intPtLen As Integer = m_strImageFileID.Length
				' The ID must be longer than the padded number so the project part is not empty.
				' For example, ID "01" for number "1" is rejected.
				If intPtLen > intNoLen Then
					Dim strPtNO As String = Right(m_strImageFileID, intNoLen)
					m_strProjectNo = Left(m_strImageFileID, intPtLen - intNoLen)

					' The figure number is narrowed before comparison, because the number pattern
					' also accepts full-width letters and brackets.
					If clsUtil_CW.ConvNarrowChar(strNo) <> strPtNO Then
						AddWarn(dtc, strItem, clsUtil_CW.GetStringFormat("附图图像识别ID与附图编号不一致。" & vbNewLine &
																"（{0}）", m_strImageFileID), m_strNo)
						m_blnErr = True
					End If
				Else
					AddWarn(dtc, strItem, clsUtil_CW.GetStringFormat("附图图像识别ID不正确。" & vbNewLine &
																"（{0}）", m_strImageFileID), m_strNo)
					m_blnErr = True
				End If
			Else
				' Reached when the text is not exactly one entry. The item label then has no
				' figure number.
				AddWarn(dtc, "附图", clsUtil_CW.GetStringFormat("附图图像识别ID不正确。" & vbNewLine &
														"（{0}）", m_strText))
				m_blnErr = True
			End If
		End Sub
		'---------------------------------------------------------------------------------------------------------------------------------
		'<概 要>																								<br/>	
		'•	警告情報リストに警告メッセージを追加する
		'---------------------------------------------------------------------------------------------------------------------------------
		Private Sub AddWarn(dtc As DataCheck, strItem As String, strMsg As String, Optional strNo As String = Nothing)
			dtc.AddWarn("FIGURE", "FIGURE", strItem, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others, strMsg, strNo, Nothing, False)
		End Sub

#End Region

	End Class

End Class

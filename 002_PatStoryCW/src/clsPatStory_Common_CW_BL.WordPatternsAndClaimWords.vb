' Holds the claim-word helpers of clsPatStory_Common_CW_BL: private routines that build regex
' alternation patterns from the accept and except word tables, per-claim word lists, word count
' records, a highlight colour allocator, a recent-files list kept in an XML file, and a sort key
' for item signs. ClaimWords keeps WordCountInfo lists and exposes them as newline-joined text.
' HilightTextColor hands out colour pairs per key and remembers them, so a key keeps its colour.
' RecentFiles loads its table at construction, and each AddFileInfo trims the table to the newest
' entries and rewrites the whole XML. SignNumSortKey parses a sign once in its constructor, so
' CompareTo only compares the parsed parts.
Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsUtil_CW

Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class ClaimWordsInfo
        ''' <summary>
        '''  クレームワード除外（使用しない）種類
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum EXCEPT_TYPE
            ''' <summary>
            ''' Equal to Include take the values 0 to 3. The EXCEPT_TYPE_ names below are aliases
            ''' with the same values, so either spelling compares equal.
            ''' </summary>
            Equal
            Start
            Finish
            Include
            EXCEPT_TYPE_EQUAL = Equal
            EXCEPT_TYPE_START = Start
            EXCEPT_TYPE_FINISH = Finish
            EXCEPT_TYPE_INCLUDE = Include
        End Enum

        ''' <summary>
        ''' 指定されたワードと一致する除外データ・受容データを削除する
        ''' </summary>
        ''' <param name="tbl"></param>
        ''' <param name="strWord"></param>
        ''' <remarks></remarks>
        Private Sub RemoveWordData(tbl As DataTable, strWord As String)
            ' The matching rows are first collected into an array, because removing rows from
            ' tbl.Rows while enumerating it would invalidate the enumerator. Every row whose
            ' KEY_WORD equals strWord is removed, so duplicates go too. When nothing matches, the
            ' table is left unchanged.
            Dim aRow As DataRow() = (From r As DataRow In tbl.Rows
                            Where r(KEY_WORD) = strWord).ToArray
            For Each r As DataRow In aRow
                tbl.Rows.Remove(r)
            Next
        End Sub

        ''' <summary>
        ''' 受容テーブルから受容パターン文字列を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub GetAcceptPtn()
            ' Concatenating with an empty string turns null cells into an empty string, and the
            ' loop below skips those.
            Dim lstWord As List(Of String) = (From r As DataRow In m_dtAccept.Rows
                Select CStr("" & r(KEY_WORD))).ToList
            ' Longest words go first because a regex alternation tries its branches left to right.
            ' "ABC" must come before "AB", or the shorter word would win on text that contains
            ' both. Distinct then drops repeated words.
            lstWord = (From str As String In lstWord Order By str.Length Descending).Distinct.ToList

            ' The pattern is reset before it is rebuilt. With no non-empty words it stays an empty
            ' string.
            m_strAcceptPtn = ""
            For Each strW As String In lstWord
                If strW <> "" Then
                    ' The bar is added only between entries. Two words "ab" and "a" give the
                    ' pattern for "ab", a bar, then the pattern for "a", with no leading or
                    ' trailing bar.
                    If m_strAcceptPtn <> "" Then m_strAcceptPtn &= "|"
                    ' 省略使用許容ワードの Wide チェック
                    m_strAcceptPtn &= GetWideNarrowPattern(strW, True)
                End If
            Next

        End Sub

        ''' <summary>
        ''' 除外テーブルから近接語の優先キーワードを取得する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub GetPrefixPtn()
            ' Only rows flagged as in use and of exclusion type Finish are taken. In VB, CStr of
            ' an enum yields its number, so the stored type is compared with the text "2".
            Dim lstWord As List(Of String) = (From r As DataRow In m_dtExcept.Rows
                                              Where ConvStrToBln("" & r(KEY_USE)) AndAlso r(KEY_EXCEPT_TYPE) = CStr(EXCEPT_TYPE.Finish)
                                              Select CStr("" & r(KEY_WORD))).ToList
            ' The words use the same longest-first ordering as GetAcceptPtn, for the same reason.
            lstWord = (From str As String In lstWord Order By str.Length Descending).Distinct.ToList
            m_strPrefixPtn = ""
            For Each strW As String In lstWord
                If strW <> "" Then
                    If m_strPrefixPtn <> "" Then m_strPrefixPtn &= "|"
                    m_strPrefixPtn &= GetWideNarrowPattern(strW, True)
                End If
            Next
        End Sub

        ''' <summary>
        ''' クレームワードXMLファイル（ClaimWordsAccept,Except.xml）のフルパスを取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetXMLFileName() As String
            Return Path.Combine(GetAppUserPath("PatStoryCW"), XML_CLAIM_WORDS_INFO)
        End Function
    End Class

    ''' <summary>
    ''' 請求項単位のデータを保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClaimWords
        ''' <summary>
        ''' クレームワード情報
        ''' </summary>
        ''' <remarks></remarks>
        Public Structure CLAIM_WORD
            Dim Word As String
            Dim Count As Integer
            Public Sub New(strWord As String, Optional intCount As Integer = 0)
                Word = strWord
                Count = intCount
            End Sub
        End Structure

        Private m_intClaimNo As Integer   ' 請求項番号
        Private m_strID As String         ' 請求項ID
        ''' <summary>
        ''' These lists start empty, and the constructor replaces them only with a non-null list. So
        ''' the properties below never return Nothing.
        ''' </summary>
        Private m_lstClaimWords As New List(Of WordCountInfo) 'クレームワード
        Private m_lstClaimNumUnit As New List(Of WordCountInfo)  'クレーム数単位
        Private m_lstClaimChemSign As New List(Of WordCountInfo)  'クレーム化学記号
        Private m_strText As String ' 請求項のテキスト

        Public Sub New(strID As String, intClaimNo As Integer, strText As String, _
                       Optional lstClaimWords As List(Of WordCountInfo) = Nothing, _
                       Optional lstClaimNumUnit As List(Of WordCountInfo) = Nothing, _
                       Optional lstClaimChemSign As List(Of WordCountInfo) = Nothing)
            m_strID = strID
            m_intClaimNo = intClaimNo
            m_strText = strText
            ' Each optional list that is given replaces the empty default by reference. The
            ' instance then shares the caller's list, and later changes on either side are seen by
            ' both.
            SetWordCountInfo(lstClaimWords, m_lstClaimWords)
            SetWordCountInfo(lstClaimNumUnit, m_lstClaimNumUnit)
            SetWordCountInfo(lstClaimChemSign, m_lstClaimChemSign)
        End Sub

        Public ReadOnly Property ID() As String
            Get
                Return m_strID
            End Get
        End Property

        Public ReadOnly Property ClaimNo() As Integer
            Get
                Return m_intClaimNo
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get
        End Property

        ''' <summary>
        ''' Returns the live list, not a copy, so callers that add or remove items change this
        ''' claim's data.
        ''' </summary>
        Public ReadOnly Property WordsList() As List(Of WordCountInfo)
            Get
                Return m_lstClaimWords
            End Get
        End Property

        Public ReadOnly Property NumUnitList() As List(Of WordCountInfo)
            Get
                Return m_lstClaimNumUnit
            End Get
        End Property

        Public ReadOnly Property ChemSignList() As List(Of WordCountInfo)
            Get
                Return m_lstClaimChemSign
            End Get
        End Property

        ''' <summary>
        ''' 用語テーブルの語句の列名
        ''' </summary>
        Public Const _strName As String = KEY_WORD

        ''' <summary>
        ''' チェック対象の語句（改行区切り）
        ''' </summary>
        Public ReadOnly Property InclusionWordsText() As String
            Get
                ' Words are joined with LF only, and an empty word list yields an empty string.
                ' For example, "x" and "y" give "x" & vbLf & "y".
                Return String.Join(vbLf, (From w In m_lstClaimWords Select w.Word).ToArray)
            End Get
        End Property

        ''' <summary>
        ''' チェック対象外の語句（数詞単位・化学記号、改行区切り）
        ''' </summary>
        Public ReadOnly Property ExclusionWordsText() As String
            Get
                ' Number-unit words come first, then chemical signs, all joined with LF into one
                ' block.
                Return String.Join(vbLf, (From w In m_lstClaimNumUnit.Concat(m_lstClaimChemSign) Select w.Word).ToArray)
            End Get
        End Property

        ''' <summary>
        ''' 単語セットインスタンスを作成・設定する
        ''' </summary>
        ''' <param name="lstRef"></param>
        ''' <param name="lstTarget"></param>
        ''' <remarks></remarks>
        Private Sub SetWordCountInfo(lstRef As List(Of WordCountInfo), ByRef lstTarget As List(Of WordCountInfo))

            ' lstTarget is ByRef, so the assignment replaces the caller's field. When lstRef is
            ' Nothing, the field keeps its empty list.
            If lstRef IsNot Nothing Then
                lstTarget = lstRef
            End If

        End Sub
    End Class

    ''' <summary>
    ''' 単語（基本、化学式、材料）の種類ごとにカウント・解説などの情報を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class WordCountInfo
        Private m_strWord As String                '   単語
        Private m_intCnt As Integer                 ' カウント数
        Private m_lstOriginalText As New List(Of String)  ' 表示文字列
        Private m_strSuperWord As String        ' 基本形


        Public Sub New(strWord As String, Optional intCount As Integer = 0, Optional lstOriginalText As List(Of String) = Nothing, Optional strSuperWord As String = "")
            m_strWord = strWord
            m_intCnt = intCount
            ' If no display texts are given, or the given list is empty, the word itself becomes
            ' the only display text, so the list always starts with at least one entry. A given
            ' list is copied item by item into this instance's own list.
            If lstOriginalText Is Nothing OrElse lstOriginalText.Count = 0 Then
                m_lstOriginalText.Add(strWord)
            Else
                m_lstOriginalText.AddRange(lstOriginalText)
            End If
            m_strSuperWord = strSuperWord
        End Sub

        Public ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property

        Public Property Count() As Integer
            Get
                Return m_intCnt
            End Get
            Set(value As Integer)
                m_intCnt = value
            End Set
        End Property

        Public Property OriginalTextList() As List(Of String)
            Get
                Return m_lstOriginalText
            End Get
            Set(value As List(Of String))
                ' The setter stores the given list itself, replacing the list filled in the
                ' constructor.
                m_lstOriginalText = value
            End Set
        End Property

        Public Property SuperWord() As String
            Get
                Return m_strSuperWord
            End Get
            Set(value As String)
                m_strSuperWord = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 重要度の強調で使用する文字色と背景色を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class HilightTextColor
        ''' <summary>
        ''' Index of the last palette entry handed out. It stays -1 until the first new key is
        ''' coloured.
        ''' </summary>
        Private m_intCnt As Integer = -1
        ''' <summary>
        ''' Palette left after the excluded background colours are removed, in the order set in
        ''' SetInit.
        ''' </summary>
        Private m_lstColor As New List(Of TEXT_COLOR)

        ''' <summary>
        ''' Every colour handed out, tagged with its key, plus any entries inherited through the
        ''' constructor. GetTextColor searches it first.
        ''' </summary>
        Private m_lstColHistory As New List(Of TEXT_COLOR)
        ''' <summary>
        ''' Becomes True once every palette background appears in the history. After that, colours
        ''' are handed out in plain rotation.
        ''' </summary>
        Private m_blnFilled As Boolean = False

        ''' <summary>
        ''' 文字色と背景色のペアを表す構造体
        ''' </summary>
        ''' <remarks></remarks>
        Public Structure TEXT_COLOR
            Dim ForeColor As Color
            Dim BackColor As Color
            Dim Text As String
            Public Sub New(colFore As Color, colBack As Color, Optional strText As String = "")
                ForeColor = colFore
                BackColor = colBack
                Text = strText
            End Sub
        End Structure

        ''' <summary>
        ''' Uses the standard palette with no inherited history, leaving out the given background
        ''' colours.
        ''' </summary>
        Public Sub New(ParamArray acolExceptBackColor As Color())
            SetInit(Nothing, acolExceptBackColor)
        End Sub

        ''' <summary>
        ''' atco carries the history of an earlier instance. Keys then keep their colours, and the
        ''' first pass skips colours already used.
        ''' </summary>
        Public Sub New(atco As TEXT_COLOR(), ParamArray acolExceptBackColor As Color())
            SetInit(atco, acolExceptBackColor)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                ' Counts only the palette entries left after exclusion, not the history.
                Return m_lstColor.Count
            End Get
        End Property

        ''' <summary>
        ''' Live history list, which a later instance can take as atco.
        ''' </summary>
        Public ReadOnly Property ColorHistoryList() As List(Of TEXT_COLOR)
            Get
                Return m_lstColHistory
            End Get
        End Property

        ''' <summary>
        ''' 指定されたキー（文字）で前回設定した文字色・背景色がある場合は同じ色で返し、
        ''' ない場合は新しい色を返す
        ''' </summary>
        ''' <param name="strKey">文字</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTextColor(strKey As String) As TEXT_COLOR

            ' A known key returns its stored colour at once, so the same text is always painted
            ' the same way.
            Dim iIdx As Integer = m_lstColHistory.FindIndex(Function(x) x.Text = strKey)
            If iIdx >= 0 Then '既に同じキーのインスタンスがある場合
                Return m_lstColHistory(iIdx)
            End If

            ' 色の１巡目は順番に色取得
            If m_blnFilled Then
                ' After the first pass, each new key takes the next palette entry in turn.
                m_intCnt += 1
            Else
                ' 一巡目
                Dim iPosOfColor As Integer = m_lstColor.FindIndex(Function(x1) Not m_lstColHistory.Exists(Function(x2) x2.BackColor = x1.BackColor))
                ' Once every background has been used, the rotation restarts at the first entry
                ' and stays in rotation mode from then on.
                If iPosOfColor < 0 Then '　一巡した場合
                    m_intCnt = 0
                    m_blnFilled = True
                Else
                    m_intCnt = iPosOfColor
                End If
            End If
            ' Wraps the rotation, so after the last palette entry the next new key gets entry 0
            ' again. It also covers the starting value of -1.
            If m_intCnt < 0 OrElse m_intCnt >= m_lstColor.Count Then
                m_intCnt = 0
            End If
            Dim tcoBase As TEXT_COLOR = m_lstColor(m_intCnt)
            ' The key is stored in Text so that the history lookup above finds this pair next
            ' time.
            Dim tco As New TEXT_COLOR(tcoBase.ForeColor, tcoBase.BackColor, strKey)
            m_lstColHistory.Add(tco)
            Return tco
        End Function

        ''' <summary>
        ''' Classのインスタンス変数用に色を設定する
        ''' </summary>
        ''' <param name="atco">前の結果を引き継ぐためのTEXT_COLOR配列</param>
        ''' <param name="acolExceptBackColor">除外する背景色の配列</param>
        ''' <remarks></remarks>
        Private Sub SetInit(atco As TEXT_COLOR(), acolExceptBackColor As Color())
            '色が見やすい順番で定義
            Dim lst As New List(Of Color)
            ' Colours are handed out in the order they are added here.
            lst.Add(Color.Gold)
            lst.Add(Color.Violet)
            lst.Add(Color.Cyan)
            lst.Add(Color.LawnGreen)
            lst.Add(Color.Fuchsia)
            lst.Add(Color.Red)
            lst.Add(Color.Blue)
            lst.Add(Color.Orange)
            lst.Add(Color.Lime)
            lst.Add(Color.DarkOrange)
            lst.Add(Color.Green)
            lst.Add(Color.DarkMagenta)
            lst.Add(Color.DarkGreen)
            lst.Add(Color.Navy)
            lst.Add(Color.Olive)
            lst.Add(Color.DarkRed)
            lst.Add(Color.RoyalBlue)


            ' History is loaded before the palette loop, and GetTextColor checks it first, so
            ' inherited keys keep their colours.
            If atco IsNot Nothing Then
                ' 以前のデータを引き継がないと、色がおかしくなる
                m_lstColHistory.AddRange(atco)
            End If
            For Each col As Color In lst
                Dim tco As New TEXT_COLOR(GetForeColorByBackColor(col), col)
                AddTextColor(tco, acolExceptBackColor)
            Next
        End Sub

        ''' <summary>
        ''' 文字色・背景色を設定する
        ''' </summary>
        ''' <param name="tco">文字色・背景色</param>
        ''' <param name="acolExceptBackColor">除外する背景色の配列</param>
        ''' <remarks></remarks>
        Private Sub AddTextColor(tco As TEXT_COLOR, acolExceptBackColor As Color())
            ' A palette entry is dropped if its background equals any excluded colour. With no
            ' excluded colours, every entry is kept.
            For Each colx As Color In acolExceptBackColor
                If tco.BackColor = colx Then
                    Return
                End If
            Next
            m_lstColor.Add(tco)
        End Sub

    End Class


    ''' <summary>
    ''' 履歴ファイルの情報を格納するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecentFiles

        ''' <summary>履歴ファイル（recent_file.xml）</summary>
        Private Const RECENT_FILE_XML As String = "recent_file.xml"

        ''' <summary>
        ''' These table and column names are used both in the XML file and in the in-memory table.
        ''' </summary>
        Private Const KEY_TABLE_NAME As String = "RECENT_FILES"
        Private Const KEY_FILE_NAME As String = "FILE_NAME"
        Private Const KEY_ACCESS_TIME As String = "ACCESS_TIME"

        ''' <summary>履歴に保持する上限数</summary>
        Private Const KEEP_MAX_COUNT As Integer = 9

        ''' <summary>
        ''' Full path of the history XML, set in the constructor and reused by every AddFileInfo.
        ''' </summary>
        Private m_strXML As String
        Private m_dtFiles As DataTable ' 履歴ファイル情報を保持

        Public Sub New()
            Dim dts As New DataSet
            Try
                m_strXML = Path.Combine(GetLocalAppPath(""), RECENT_FILE_XML)
                If File.Exists(m_strXML) Then
                    ' ReadSchema reads back the schema that AddFileInfo writes, so the columns
                    ' come back with their stored layout.
                    dts.ReadXml(m_strXML, System.Data.XmlReadMode.ReadSchema)
                    m_dtFiles = dts.Tables(KEY_TABLE_NAME)
                    ' For the listed product IDs, entries whose extension matches
                    ' PAT_STORY_DATA_FILE_EXT, ignoring case, are deleted from the loaded history.
                    Select Case m_strProductID
                        Case APP_ID_ANA, APP_ID_L_U, APP_ID_L_MU, APP_ID_L_UV, APP_ID_P_M, APP_ID_P_V, APP_ID_P_MV
                            For Each dr As DataRow In m_dtFiles.Rows
                                Dim strDataFile As String = "" & dr.Item(KEY_FILE_NAME)
                                If strDataFile <> "" Then
                                    If LCase(Path.GetExtension(strDataFile)) = "." & LCase(PAT_STORY_DATA_FILE_EXT) Then
                                        dr.Delete()
                                    End If
                                End If
                            Next
                            ' The rebuild leaves out rows marked deleted, since DataTable.Select
                            ' with no row state returns only current rows. It also trims the table
                            ' to the newest entries.
                            KeepRecentData()
                    End Select
                Else
                    CreateFileInfoTable()
                End If
            Catch ex As Exception
                ' If reading fails, the history starts empty instead of the constructor throwing,
                ' and the next AddFileInfo overwrites the file.
                CreateFileInfoTable()
            End Try
        End Sub

        ''' <summary>
        ''' 履歴ファイル情報を取得する
        ''' </summary>
        ''' <param name="intNum">0を指定した場合、全データを取得する（省略可）</param>
        ''' <value>履歴ファイル情報を格納した書き込み不可のプロパティ</value>
        ''' <remarks></remarks>
        Public ReadOnly Property FileList(Optional intNum As Integer = 0) As String()
            Get
                Dim lstFile As New List(Of String)
                Dim intRecentMax As Integer
                ' KeepRecentData runs on every read, so the list comes back newest first and holds
                ' at most KEEP_MAX_COUNT names.
                KeepRecentData()
                ' An intNum of 0, a negative number, or a value at least the row count returns
                ' every row; otherwise only the first intNum rows are returned. Example: with 9
                ' rows, intNum 3 returns the three newest and intNum 12 returns all 9.
                If intNum > 0 AndAlso intNum < m_dtFiles.Rows.Count Then
                    intRecentMax = intNum
                Else
                    intRecentMax = m_dtFiles.Rows.Count
                End If

                For i As Integer = 0 To intRecentMax - 1
                    lstFile.Add("" & m_dtFiles.Rows(i).Item(KEY_FILE_NAME))
                Next
                Return lstFile.ToArray
            End Get
        End Property

        ''' <summary>
        ''' 履歴ファイル情報を新規追加する
        ''' </summary>
        ''' <param name="strFile">新規追加するファイルパス</param>
        ''' <remarks></remarks>
        Public Sub AddFileInfo(strFile As String)
            Dim dts As New DataSet
            ' An empty path is ignored, and nothing is written.
            If strFile = "" Then Return
            ' The fixed-width yyyyMMddHHmmss stamp sorts as text in time order. KeepRecentData
            ' relies on this when it sorts ACCESS_TIME as a string.
            Dim strNow As String = Now.ToString("yyyyMMddHHmmss")
            ' Looks for an existing entry for the same path, using the filter text built by
            ' ConvSQLChar_WhereEqual.
            Dim aDr() As DataRow = m_dtFiles.Select(KEY_FILE_NAME & " " & ConvSQLChar_WhereEqual(strFile, False))
            If aDr.Length = 0 Then
                Dim dr As DataRow = m_dtFiles.NewRow
                dr.Item(KEY_FILE_NAME) = strFile
                dr.Item(KEY_ACCESS_TIME) = strNow
                m_dtFiles.Rows.Add(dr)
            Else
                ' A path already in the list only gets a new time stamp. That moves it to the top
                ' without creating a duplicate.
                aDr(0).Item(KEY_ACCESS_TIME) = strNow
            End If
            m_dtFiles.AcceptChanges()
            KeepRecentData() ' 現在の履歴に保持できる最大数分のデータのみ残す
            ' The table is merged into a fresh DataSet so that it can be written together with its
            ' schema. The whole file is rewritten each time.
            dts.Merge(m_dtFiles)
            dts.WriteXml(m_strXML, System.Data.XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>
        ''' 履歴ファイル情報を格納するテーブルを作成する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CreateFileInfoTable()
            ' Creates two string columns, matching the layout that AddFileInfo writes.
            m_dtFiles = New DataTable
            m_dtFiles.TableName = KEY_TABLE_NAME
            m_dtFiles.Columns.Add(KEY_FILE_NAME, GetType(String))
            m_dtFiles.Columns.Add(KEY_ACCESS_TIME, GetType(String))
            m_dtFiles.AcceptChanges()
        End Sub

        ''' <summary>
        ''' 現在の履歴に保持できる最大数分のデータのみ残す
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub KeepRecentData()
            ' Builds a new table with the same columns and copies rows in descending ACCESS_TIME
            ' order, stopping after KEEP_MAX_COUNT (9) rows. Example: 11 entries become the 9
            ' newest.
            Dim tblNew As DataTable = m_dtFiles.Clone
            Dim dra() As DataRow = m_dtFiles.Select("", "ACCESS_TIME DESC")
            For intIdx As Integer = 0 To dra.Length - 1
                If intIdx >= KEEP_MAX_COUNT Then Exit For
                Dim drNew As DataRow = tblNew.NewRow
                For Each colx As DataColumn In tblNew.Columns
                    drNew(colx.ColumnName) = dra(intIdx).Item(colx.ColumnName)
                Next
                tblNew.Rows.Add(drNew)
            Next
            tblNew.AcceptChanges()
            ' The trimmed copy replaces the field, so rows taken from the old table no longer
            ' belong to m_dtFiles.
            m_dtFiles = tblNew
        End Sub
    End Class
    ''' <summary>
    ''' 項番ソートキーを保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SignNumSortKey : Implements IComparable

        Public Enum NUM_PATTERN
            UnKnown         ' 該当なし
            NumFirst        ' 数字のみ or 数字 + 枝番
            AlphaNum        ' アルファベット + 数字 (+ 枝番)
        End Enum

        ''' <summary>
        ''' These fields hold the parsed parts of the sign and are set only in the constructor.
        ''' </summary>
        Private m_intNum As Integer         ' 数字部
        Private m_strSubNum As String       ' 枝番
        Private m_strAlpha As String        ' アルファベット部
        Private m_strBaseSignNum As String  ' 元の符号
        Private m_ptn As NUM_PATTERN        ' 符号パターン

        ''' <summary>
        ''' コンストラクタ（項番符号を解析する）
        ''' </summary>
        ''' <param name="strSignNum">項番符号</param>
        ''' <remarks></remarks>
        Public Sub New(strSignNum As String)
            ' ▽　変数初期化
            m_intNum = -1
            m_strSubNum = ""
            m_strAlpha = ""
            m_strBaseSignNum = ""
            m_ptn = NUM_PATTERN.UnKnown
            ' △　変数初期化
            m_strBaseSignNum = strSignNum ' 元の符号
            ' 数字始まりの場合
            Dim match As Match = Regex.Match("" & strSignNum, "^(\d+)(.*)$")
            ' A leading run of digits makes the sign NumFirst, and everything after the digits is
            ' the sub-number. Example: "12a" gives number 12 and sub-number "a", and "7" gives 7
            ' and "". In .NET, \d also matches full-width digits, so the digits pass through
            ' ConvNarrowChar before parsing.
            If match.Success Then
                Dim strNum As String = "" & match.Groups(1).Value
                Dim strSubNum As String = "" & match.Groups(2).Value
                ' If parsing fails, for example with too many digits, the pattern stays UnKnown
                ' and m_intNum becomes 0, because TryParse writes 0 on failure. The alphabet
                ' branch is not tried.
                If Integer.TryParse(ConvNarrowChar(strNum), m_intNum) Then
                    ' OK
                    m_strSubNum = strSubNum
                    m_ptn = NUM_PATTERN.NumFirst
                End If
            Else
                ' アルファベット始まりの場合
                match = Regex.Match("" & strSignNum, "^([A-Za-zＡ-Ｚａ-ｚ]+)(\d*)(.*)$")
                ' The pattern takes half- or full-width letters, then optional digits, then the
                ' rest. Example: "A3-1" gives alphabet "A", number 3 and sub-number "-1". "B"
                ' alone is AlphaNum with the number still -1, so it sorts before "B1".
                If match.Success Then
                    Dim strAlpha As String = "" & match.Groups(1).Value
                    Dim strNum As String = "" & match.Groups(2).Value
                    Dim strSubNum As String = "" & match.Groups(3).Value
                    ' An empty digit part is accepted and leaves m_intNum at -1.
                    If strNum = "" OrElse Integer.TryParse(ConvNarrowChar(strNum), m_intNum) Then
                        ' OK
                        m_ptn = NUM_PATTERN.AlphaNum
                        m_strAlpha = strAlpha
                        m_strSubNum = strSubNum
                    End If
                End If
            End If

        End Sub

        ''' <summary>項番符号の数字部を取得する</summary>
        ''' <value>数字部を格納した書き込み不可のプロパティ</value>
        ''' <remarks></remarks>
        Private ReadOnly Property NumPart() As Integer
            Get
                Return m_intNum
            End Get
        End Property

        ''' <summary>項番符号の枝番を取得する</summary>
        ''' <value>枝番を格納した書き込み不可のプロパティ</value>
        ''' <remarks></remarks>
        Private ReadOnly Property SubNumPart() As String
            Get
                Return m_strSubNum
            End Get
        End Property

        ''' <summary>項番符号のアルファベット部を取得する</summary>
        ''' <value>アルファベット部を格納した書き込み不可のプロパティ</value>
        ''' <remarks></remarks>
        Private ReadOnly Property AlphaPart() As String
            Get
                Return m_strAlpha
            End Get
        End Property

        ''' <summary>項番符号のパターンを取得する</summary>
        ''' <value>符号パターンを格納した書き込み不可のプロパティ</value>
        ''' <remarks></remarks>
        Private ReadOnly Property NumPattern() As NUM_PATTERN
            Get
                Return m_ptn
            End Get
        End Property

        ''' <summary>元の項番符号（ソート前）を取得する</summary>
        ''' <value>元の項番符号（ソート前）を格納した書き込み不可のプロパティ</value>
        ''' <remarks></remarks>
        Private ReadOnly Property OriginalSign() As String
            Get
                Return m_strBaseSignNum
            End Get
        End Property

        ''' <summary>符号の種類</summary>
        Public Enum KindNum
            Number          ' 数字始まり
            Alpha           ' アルファベット始まり
            Other           ' 該当なし
        End Enum

        ''' <summary>項番符号の種類を取得する</summary>
        Public ReadOnly Property Kind() As KindNum
            Get
                ' Maps the internal pattern to the public kind, with UnKnown becoming Other.
                Select Case m_ptn
                    Case NUM_PATTERN.NumFirst
                        Return KindNum.Number
                    Case NUM_PATTERN.AlphaNum
                        Return KindNum.Alpha
                End Select
                Return KindNum.Other
            End Get
        End Property

        ''' <summary>項番符号にアルファベットを含むか</summary>
        Public ReadOnly Property ExistAlfa() As Boolean
            Get
                ' Checks the whole original sign, so "12a" is of kind Number yet still reports
                ' True.
                Return Regex.IsMatch("" & m_strBaseSignNum, "[A-Za-zＡ-Ｚａ-ｚ]")
            End Get
        End Property

        ''' <summary>項番符号の数字部を取得する</summary>
        Public ReadOnly Property Number() As Integer
            Get
                ' The number is -1 when no digits were parsed and 0 when digits were found but did
                ' not parse.
                Return m_intNum
            End Get
        End Property

        ''' <summary>
        ''' 項番の順序を判別する
        ''' </summary>
        ''' <param name="obj">比較対象の項番ソートキー</param>
        ''' <returns>
        ''' Integer型の値を返す
        ''' 負数: 自身の項目がobjより小さい
        '''  0:　どちらが前でも順序に影響しない
        ''' 正数:　自身の項目がobjより大きい
        ''' </returns>
        ''' <remarks>IComparableインタフェースによるメソッド</remarks>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo

            Dim intCompare As Integer
            Dim skeTarget As SignNumSortKey = DirectCast(obj, SignNumSortKey)
            ' Signs of different patterns, or two unparsed signs, fall back to String.CompareTo on
            ' the original text, which is culture-sensitive. Example: "A2" against "10" compares
            ' the two strings.
            If Me.NumPattern <> skeTarget.NumPattern OrElse (Me.NumPattern = skeTarget.NumPattern AndAlso Me.NumPattern = NUM_PATTERN.UnKnown) Then
                ' パターンが異なる時、あるいは パターン不明で両方一致するとき
                Return Me.OriginalSign.CompareTo(skeTarget.OriginalSign)
            Else
                Select Case Me.NumPattern
                    Case NUM_PATTERN.NumFirst
                        ' Numbers compare numerically before sub-numbers compare as text, so "2"
                        ' sorts before "10" and "3a" before "3b".
                        intCompare = Me.NumPart.CompareTo(skeTarget.NumPart)
                        If intCompare = 0 Then
                            intCompare = Me.SubNumPart.CompareTo(skeTarget.SubNumPart)
                        End If
                    Case NUM_PATTERN.AlphaNum
                        ' Alphabet parts compare first as strings, then numbers, then sub-numbers.
                        ' So "A10" follows "A2", and "B1" follows every sign starting with "A"
                        ' alone.
                        intCompare = Me.AlphaPart.CompareTo(skeTarget.AlphaPart)
                        If intCompare = 0 Then
                            intCompare = Me.NumPart.CompareTo(skeTarget.NumPart)
                            If intCompare = 0 Then
                                intCompare = Me.SubNumPart.CompareTo(skeTarget.SubNumPart)
                            End If
                        End If
                End Select
                Return intCompare
            End If
        End Function

    End Class
End Class

' Builds regex alternation patterns from the claim-word accept and exception tables, and holds
' per-claim word counts. It also hands out a stable highlight colour for each key, keeps a
' recent-files list on disk, and splits drawing-sign strings into sortable parts. ClaimWordsInfo
' reads its own DataTable fields (m_dtAccept, m_dtExcept) and writes the pattern strings
' m_strAcceptPtn and m_strPrefixPtn. ClaimWords groups lists of WordCountInfo per claim.
' HilightTextColor and RecentFiles each keep private state that later calls depend on: the colour
' history, and the table reloaded from and saved to XML.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_Common_CW_BL
    '-----------------------------------------------------------------------------------------------------------------
    'クレーム語　出現回数情報群
    '
    Partial Public Class ClaimWordsInfo

        ''' <summary>
        ''' Removes every row whose KEY_WORD column equals strWord. The matches are first copied
        ''' into an array with ToArray, because removing rows from tbl.Rows while enumerating that
        ''' same collection would break the enumeration. If nothing matches, the table is left
        ''' unchanged.
        ''' </summary>
        Private Sub RemoveWordData(ByVal tbl As DataTable, ByVal strWord As String)
            Dim aryDelRow As DataRow() = (From r As DataRow In tbl.Rows Where r.Item(KEY_WORD) = strWord).ToArray()
            For Each datRow As DataRow In aryDelRow
                tbl.Rows.Remove(datRow)
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds m_strAcceptPtn as one alternation "w1|w2|..." over all accepted words. Sorting
        ''' by length descending puts longer words first, so for accepted words "AB" and "ABC" the
        ''' pattern tries "ABC" before "AB" and the regex does not stop at the shorter prefix.
        ''' </summary>
        Private Sub GetAcceptPtn()
            Dim lstPtn As List(Of String) = (From r As DataRow In m_dtAccept.Rows
                                       Select CStr("" & r.Item(KEY_WORD))).ToList()
            lstPtn = (From c As String In lstPtn Order By c.Length Descending Distinct).ToList()

            ' Reset first so a repeated call replaces the pattern instead of appending to it; if
            ' the table has no non-empty words the pattern stays "".
            m_strAcceptPtn = ""
            For Each strOne As String In lstPtn
                ' Empty words are skipped because an empty alternative would let the pattern match
                ' the empty string everywhere.
                If strOne = "" Then Continue For
                If m_strAcceptPtn <> "" Then m_strAcceptPtn &= "|"
                m_strAcceptPtn &= clsUtil_CW.GetWideNarrowPattern(strOne, True)
            Next
        End Sub

        ''' <summary>
        ''' Same construction as GetAcceptPtn, but only over exception rows whose KEY_USE flag
        ''' converts to True and whose KEY_EXCEPT_TYPE is Finish. CStr on the enum gives its numeric
        ''' value as text, so Finish is compared as "2". The result, longest word first and
        ''' "|"-joined, is stored in m_strPrefixPtn.
        ''' </summary>
        Private Sub GetPrefixPtn()
            Dim lstPtn As List(Of String) = (From r As DataRow In m_dtExcept.Rows
                                       Where clsUtil_CW.ConvStrToBln("" & r.Item(KEY_USE)) AndAlso
                                                  r.Item(KEY_EXCEPT_TYPE) = CStr(EXCEPT_TYPE.Finish)
                                       Select CStr("" & r.Item(KEY_WORD))).ToList()
            lstPtn = (From c As String In lstPtn Order By c.Length Descending Distinct).ToList()

            m_strPrefixPtn = ""
            For Each strOne As String In lstPtn
                If strOne = "" Then Continue For
                If m_strPrefixPtn <> "" Then m_strPrefixPtn &= "|"
                m_strPrefixPtn &= clsUtil_CW.GetWideNarrowPattern(strOne, True)
            Next
        End Sub

        ''' <summary>
        ''' クレーム語ファイルパスの取得
        ''' </summary>
        ''' <returns>クレーム語ファイルパス</returns>
        ''' <remarks></remarks>
        Private Function GetXMLFileName() As String
            ' The file name XML_CLAIM_WORDS_INFO is combined with the per-user application folder
            ' that clsUtil_CW returns for "PatStoryCW".
            Return Path.Combine(clsUtil_CW.GetAppUserPath("PatStoryCW"), XML_CLAIM_WORDS_INFO)
        End Function

        ''' <summary>
        ''' Members take the default values 0 to 3 in declaration order (Equal=0, Start=1, Finish=2,
        ''' Include=3); GetPrefixPtn depends on Finish being compared through its numeric text.
        ''' </summary>
        Public Enum EXCEPT_TYPE
            Equal
            Start
            Finish
            Include
        End Enum
    End Class

    '------------------------------------------------------------------------------------------------------------------
    'クレーム単位のクレーム語リスト
    '
    Public Class ClaimWords
        'クレーム番号
        Private m_intClaimNo As Integer
        'KEY値
        Private m_strID As String
        'クレーム語（文）リスト
        Private m_lstClaimWords As New List(Of WordCountInfo)
        'クレーム語数値数量単位リスト
        Private m_lstClaimNumUnit As New List(Of WordCountInfo)
        'クレーム語化学式サインリスト
        Private m_lstClaimChemSign As New List(Of WordCountInfo)

        Private m_strText As String


        ''' <summary>
        ''' Field initializers run before this body, so each of the three lists already holds an
        ''' empty list. A list passed in replaces that default by reference, not by copy, so later
        ''' changes the caller makes to it show through WordsList, NumUnitList or ChemSignList.
        ''' </summary>
        Public Sub New(ByVal strID As String, ByVal intClaimNo As Integer, ByVal strText As String,
                        Optional ByVal lstClaimWords As List(Of WordCountInfo) = Nothing, Optional ByVal lstClaimNumUnit As List(Of WordCountInfo) = Nothing,
                        Optional ByVal lstClaimChemSign As List(Of WordCountInfo) = Nothing)
            m_strID = strID
            m_intClaimNo = intClaimNo
            m_strText = strText
            SetWordCountInfo(lstClaimWords, m_lstClaimWords)
            SetWordCountInfo(lstClaimNumUnit, m_lstClaimNumUnit)
            SetWordCountInfo(lstClaimChemSign, m_lstClaimChemSign)
        End Sub
        ''' <summary>
        ''' Plain word/count pair; Count starts at 0 unless given.
        ''' </summary>
        Public Structure CLAIM_WORD
            Public Word As String
            Public Count As Integer
            Public Sub New(ByVal strWord As String, Optional intCount As Integer = 0)
                Word = strWord
                Count = intCount
            End Sub
        End Structure

        Public ReadOnly Property ID As String
            Get
                Return m_strID
            End Get
        End Property

        Public ReadOnly Property ClaimNo As Integer
            Get
                Return m_intClaimNo
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return m_strText
            End Get
        End Property

        ''' <summary>
        ''' Returns the live list, so callers that add or remove entries change this claim's data
        ''' directly.
        ''' </summary>
        Public ReadOnly Property WordsList As List(Of WordCountInfo)
            Get
                Return m_lstClaimWords
            End Get
        End Property

        Public ReadOnly Property NumUnitList As List(Of WordCountInfo)
            Get
                Return m_lstClaimNumUnit
            End Get
        End Property

        Public ReadOnly Property ChemSignList As List(Of WordCountInfo)
            Get
                Return m_lstClaimChemSign
            End Get
        End Property

        ''' <summary>
        ''' lstTarget is ByRef so assigning it replaces the caller's field itself; passing Nothing
        ''' keeps the existing empty list rather than leaving the field Nothing.
        ''' </summary>
        Private Sub SetWordCountInfo(lstRef As List(Of WordCountInfo), ByRef lstTarget As List(Of WordCountInfo))
            If lstRef Is Nothing = False Then
                lstTarget = lstRef
            End If
        End Sub
    End Class

    '---------------------------------------------------------------------------------------------------
    Public Class WordCountInfo
        Private m_strWord As String
        Private m_intCnt As Integer
        Private m_lstOriginalText As List(Of String)
        Private m_strSuperWord As String
        ''' <summary>
        ''' The constructor guarantees at least one original text: with no list or an empty one, the
        ''' word itself is stored (Word "abc" gives OriginalTextList {"abc"}). A non-empty list is
        ''' copied into a new list, so the caller's list is not shared.
        ''' </summary>
        Public Sub New(ByVal strWord As String, Optional ByVal intCount As Integer = 0,
                       Optional lstOriginalText As List(Of String) = Nothing,
                       Optional ByVal strSuperWord As String = "")
            m_lstOriginalText = New List(Of String)

            m_strWord = strWord
            m_intCnt = intCount
            If lstOriginalText Is Nothing OrElse lstOriginalText.Count = 0 Then
                m_lstOriginalText.Add(strWord)
            Else
                m_lstOriginalText.AddRange(lstOriginalText)
            End If
            m_strSuperWord = strSuperWord
        End Sub

        Public ReadOnly Property Word As String
            Get
                Return m_strWord
            End Get
        End Property

        Public Property Count As Integer
            Get
                Return m_intCnt
            End Get
            Set(value As Integer)
                m_intCnt = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the given reference as is, so the at-least-one-entry rule holds only
        ''' for lists built by the constructor.
        ''' </summary>
        Public Property OriginalTextList As List(Of String)
            Get
                Return m_lstOriginalText
            End Get
            Set(value As List(Of String))
                m_lstOriginalText = value
            End Set
        End Property

        Public Property SuperWord As String
            Get
                Return m_strSuperWord
            End Get
            Set(value As String)
                m_strSuperWord = value
            End Set
        End Property
    End Class

    '------------------------------------------------------------------------------------------------------------------
    '文字色（ハイライト色）取得
    '
    Public Class HilightTextColor
        ''' <summary>
        ''' A colour pair plus the key it was handed out for; palette entries carry an empty Text,
        ''' history entries carry the key.
        ''' </summary>
        Public Structure TEXT_COLOR
            Public ForeColor As Color
            Public BackColor As Color
            Public Text As String

            Public Sub New(ByVal colFore As Color, ByVal colBack As Color, Optional strText As String = "")
                ForeColor = colFore
                BackColor = colBack
                Text = strText
            End Sub
        End Structure
        ''' <summary>
        ''' Index into m_lstColor of the colour handed out most recently; -1 before the first call.
        ''' </summary>
        Private m_intCnt As Integer = -1
        Private m_lstColor As New List(Of TEXT_COLOR)       '' AddTextColorでフィルタされた色リスト
        Private m_lstColHistory As New List(Of TEXT_COLOR)  '' ロードで与えられた色と取得した色の履歴のリスト
        Private m_blnFilled As Boolean = False      '' ループ初期化完了フラグ

        ''' <summary>
        ''' Colours passed here are removed from the 17-colour palette by back colour; for example,
        ''' excluding Color.Red leaves Count at 16. System.Drawing Color equality also compares the
        ''' colour's name, so Color.Red and an ARGB-built red are not treated as equal.
        ''' </summary>
        Public Sub New(ParamArray acolExceptBackColor() As Color)
            Call Me.SetInit(Nothing, acolExceptBackColor)
        End Sub
        ''' <summary>
        ''' atco preloads the history, so keys already in it get their earlier colours back, and
        ''' their back colours count as used during the first pass.
        ''' </summary>
        Public Sub New(atco() As TEXT_COLOR, ParamArray acolExceptBackColor() As Color)
            Call Me.SetInit(atco, acolExceptBackColor)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lstColor.Count
            End Get
        End Property

        ''' <summary>
        ''' モデル・請求項ごとの単語の色のリスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ColorHistoryList As List(Of TEXT_COLOR)
            Get
                Return m_lstColHistory
            End Get
        End Property

        ''' <summary>
        ''' テキスト色を取得する
        ''' </summary>
        ''' <param name="strKey"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTextColor(ByVal strKey As String) As TEXT_COLOR
            ' A key already in the history always gets the same colour back, matched by exact Text
            ' equality.
            Dim intIdx As Integer = m_lstColHistory.FindIndex(Function(x) x.Text = strKey)

            If intIdx >= 0 Then
                Return m_lstColHistory.Item(intIdx)
            Else
                ' Before the palette is exhausted, a new key gets the first palette colour whose
                ' back colour is not yet in the history. If Gold and Violet are used and nothing
                ' is excluded, the result is index 2 (Cyan). Once every back colour is in use, the
                ' index restarts at 0 and m_blnFilled switches to the round-robin branch. After
                ' that, new keys take 1, 2, … and wrap back to 0 past the end.
                If m_blnFilled = True Then
                    '' リストの初回走査後は単純増加し続ける
                    m_intCnt = m_intCnt + 1
                Else
                    '' “履歴色”にないカラーのインデックスを探す
                    Dim intIdxC = Me.m_lstColor.FindIndex(Function(x1) Me.m_lstColHistory.Exists(Function(x2) (x2.BackColor = x1.BackColor)) = False)
                    If intIdxC < 0 Then
                        '' 初回で履歴にある全てのカラーが利用済みの場合はInit
                        m_intCnt = 0
                        m_blnFilled = True
                    Else
                        '' 初回は得られたインデックスを用いる
                        m_intCnt = intIdxC
                    End If
                End If
                ' Keeps the index inside the palette; for example, with 17 colours, incrementing
                ' from 16 gives 17, which wraps to 0.
                If m_intCnt < 0 OrElse m_intCnt >= m_lstColor.Count Then
                    m_intCnt = 0
                End If

                ''テキスト色の履歴にTextプロパティがQueryのテキストなしで存在するStaticな色部分を追加して返す
                Dim tcoR = m_lstColor.Item(m_intCnt)
                ' The key is stored as Text so a later call with the same key is answered from the
                ' history at the FindIndex above.
                Dim tcoU As New TEXT_COLOR(tcoR.ForeColor, tcoR.BackColor, strKey)
                m_lstColHistory.Add(tcoU)
                Return tcoU
            End If
        End Function

        ''' <summary>
        ''' The palette order below is the order colours are handed out. The fore colour for each
        ''' back colour comes from GetForeColorByBackColor. The history is loaded independently of
        ''' the palette filter, so a preloaded colour may even be one that is excluded.
        ''' </summary>
        Private Sub SetInit(atco() As TEXT_COLOR, acolExceptBackColor() As Color)
            Dim aoColor As New List(Of Color)
            aoColor.Add(Color.Gold)
            aoColor.Add(Color.Violet)
            aoColor.Add(Color.Cyan)
            aoColor.Add(Color.LawnGreen)
            aoColor.Add(Color.Fuchsia)
            aoColor.Add(Color.Red)
            aoColor.Add(Color.Blue)
            aoColor.Add(Color.Orange)
            aoColor.Add(Color.Lime)
            aoColor.Add(Color.DarkOrange)
            aoColor.Add(Color.Green)
            aoColor.Add(Color.DarkMagenta)
            aoColor.Add(Color.DarkGreen)
            aoColor.Add(Color.Navy)
            aoColor.Add(Color.Olive)
            aoColor.Add(Color.DarkRed)
            aoColor.Add(Color.RoyalBlue)

            If Not atco Is Nothing Then
                Me.m_lstColHistory.AddRange(atco)
            End If

            For Each col In aoColor
                Call Me.AddTextColor(New TEXT_COLOR(GetForeColorByBackColor(col), col), acolExceptBackColor)
            Next
        End Sub

        ''' <summary>
        ''' Rejects the colour if its back colour equals any excluded colour; otherwise appends it,
        ''' so surviving colours keep their palette order.
        ''' </summary>
        Private Sub AddTextColor(tco As TEXT_COLOR, acolExceptBackColor() As Color)
            For Each col In acolExceptBackColor
                If tco.BackColor = col Then Return
            Next
            m_lstColor.Add(tco)
        End Sub
    End Class

    '----------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 最近開いたファイル情報を管理するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecentFiles
        ''' <summary>
        ''' Stored in the folder returned by clsUtil_CW.GetLocalAppPath("").
        ''' </summary>
        Private Const RECENT_FILE_XML As String = "recent_file.xml"     ''最近使ったファイルXML
        ''DataTable
        Private Const KEY_TABLE_NAME As String = "RECENT_FILES"
        Private Const KEY_FILE_NAME As String = "FILE_NAME"          ''ファイル名
        Private Const KEY_ACCESS_TIME As String = "ACCESS_TIME"      ''最終使用日時
        ''' <summary>
        ''' FileNames and the saved XML never hold more than this many entries (9), because
        ''' KeepRecentData trims to it.
        ''' </summary>
        Private Const KEEP_MAX_COUNT As Integer = 9                  ''ファイル履歴MAX数

        Private m_strXML As String      ''最近使ったファイルXMLファイルパス
        Private m_dtFiles As DataTable  ''最近使ったファイルDataTable

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Loads the saved table with its schema. For the product IDs listed, entries whose
            ' extension equals PAT_STORY_DATA_FILE_EXT (compared case-insensitively) are marked
            ' deleted. KeepRecentData then rebuilds the table through Select, which returns only
            ' current rows, so deleted ones drop out. A missing file, or any exception while
            ' loading, leaves a new empty table instead.
            Dim datSet As New DataSet
            Dim strFile As String
            Try
                m_strXML = Path.Combine(clsUtil_CW.GetLocalAppPath(""), RECENT_FILE_XML)
                If File.Exists(m_strXML) Then
                    datSet.ReadXml(m_strXML, XmlReadMode.ReadSchema)
                    m_dtFiles = datSet.Tables(KEY_TABLE_NAME)
                    Select Case modAddInDBMng_StartUpCW.m_strProductID
                        Case APP_ID_ANA, APP_ID_L_U, APP_ID_L_MU, APP_ID_L_UV, APP_ID_P_M, APP_ID_P_V, APP_ID_P_MV
                            For Each datRow As DataRow In m_dtFiles.Rows
                                strFile = "" & datRow.Item(KEY_FILE_NAME)
                                If strFile <> "" AndAlso LCase(Path.GetExtension(strFile)) = "." & LCase(PAT_STORY_DATA_FILE_EXT) Then
                                    datRow.Delete()
                                End If
                            Next
                            KeepRecentData()
                    End Select
                    Return
                End If
                CreateFileInfoTable()
            Catch ex As Exception
                CreateFileInfoTable()
            End Try
        End Sub

        ''' <summary>
        ''' Trims and sorts first, so names come back newest first. intNum limits the count only
        ''' when it lies between 1 and Rows.Count - 1: with 5 rows, intNum 3 returns 3 names, while
        ''' intNum 0, 5 or 7 returns all 5.
        ''' </summary>
        Public ReadOnly Property FileNames(Optional ByVal intNum As Integer = 0) As String()
            Get
                Dim intLast As Integer
                Dim lstRet As New List(Of String)

                KeepRecentData()
                '返すリストの要素数を設定する
                If intNum > 0 AndAlso intNum < m_dtFiles.Rows.Count Then
                    intLast = intNum
                Else
                    intLast = m_dtFiles.Rows.Count
                End If
                '設定した要素数までのファイル名をリストに追加する
                For i As Integer = 0 To intLast - 1
                    lstRet.Add("" & m_dtFiles.Rows(i).Item(KEY_FILE_NAME))
                Next i
                Return lstRet.ToArray()
            End Get
        End Property

        '' <summary>
        '' ファイル情報をリストに追加する(現在と同じファイル情報があった場合はファイル情報を更新する）	
        '' </summary>
        '' <param name="strFile">追加するファイル名</param>
        '' <remarks></remarks>
        Public Sub AddFileInfo(ByVal strFile As String)
            ' An empty name is ignored. A new name gets a row with the current time. A known name
            ' keeps its row and only gets a new access time, which moves it to the top after
            ' sorting. Every call ends by trimming the table and overwriting the XML file.
            Dim aryRow As DataRow()
            Dim newFileRow As DataRow
            Dim datSet As New DataSet
            If strFile = "" Then Return
            ' Fixed-width digits from the largest unit down make string order the same as time
            ' order, which KeepRecentData's descending sort on this text column relies on.
            Dim strNow As String = Now.ToString("yyyyMMddHHmmss")

            '追加するファイルに対応する行をファイル情報テーブル内から探す
            aryRow = m_dtFiles.Select(KEY_FILE_NAME & " " & clsUtil_CW.ConvSQLChar_WhereEqual(strFile, False))
            If aryRow.Length = 0 Then
                '無かった場合、入れ物行を作成する
                newFileRow = m_dtFiles.NewRow        '新しい行の入れ物
                newFileRow.Item(KEY_FILE_NAME) = strFile
                newFileRow.Item(KEY_ACCESS_TIME) = strNow
                m_dtFiles.Rows.Add(newFileRow)
            Else
                'あった場合、見つかった行を更新する
                aryRow(0).Item(KEY_ACCESS_TIME) = strNow
            End If

            m_dtFiles.AcceptChanges()   ''内部値の変更を確定する
            KeepRecentData()            ''有効なデータのみをテーブルに残す
            ' The table keeps its name RECENT_FILES inside the DataSet, which is the name the
            ' constructor looks up when reading the file back.
            datSet.Merge(m_dtFiles)     ''DataSetにDataTableを取り込んでXMLファイルに書き込む
            datSet.WriteXml(m_strXML, XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>
        ''' 最近開いたファイル情報テーブルの作成	
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CreateFileInfoTable()
            ' Two string columns only; the same shape is written to and read from the XML.
            m_dtFiles = New DataTable
            m_dtFiles.TableName = KEY_TABLE_NAME
            m_dtFiles.Columns.Add(KEY_FILE_NAME, GetType(String))       ''ファイル名
            m_dtFiles.Columns.Add(KEY_ACCESS_TIME, GetType(String))     ''最終使用日時
            m_dtFiles.AcceptChanges()   ''値の変更を確定する
        End Sub

        ''' <summary>
        ''' テーブルを上位KEEP_MAX_COUNT件に絞る
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub KeepRecentData()
            ' Copies the rows in descending ACCESS_TIME order into a schema-only clone, stopping
            ' after KEEP_MAX_COUNT rows. m_dtFiles then points to the new table: row order is
            ' newest first, and the 10th and older entries are dropped for good.
            Dim dtTmp As DataTable
            Dim aryRow As DataRow()
            Dim newRow As DataRow

            dtTmp = m_dtFiles.Clone()       ''空のDataTableに、コピーと同じ列構成がセットされる
            aryRow = m_dtFiles.Select("", KEY_ACCESS_TIME & " DESC")  ''DataTableからDataRowの配列ヘ
            For i As Integer = 0 To aryRow.Length - 1
                If i >= KEEP_MAX_COUNT Then Exit For     ''上位KEEP_MAX_COUNT件に達したら抜ける
                newRow = dtTmp.NewRow       ''一旦新しい行の入れ物を値を実際の行に追加しないでつくる
                For Each datCol As DataColumn In dtTmp.Columns     ''テーブルの全ての列に対し
                    ''新しい行の入れ物に元の行の[列名]列のデータをコピーする
                    newRow.Item(datCol.ColumnName) = aryRow(i).Item(datCol.ColumnName)
                Next datCol
                dtTmp.Rows.Add(newRow)  ''あらかじめ値を保持した行を行コレクションに追加する
            Next i
            dtTmp.AcceptChanges()       ''値の変更を確定する
            ''値のコピー元は上位KEEP_MAX_COUNTの値なのでdtTmpには上位KEEP_MAX_COUNTの行が含まれる
            m_dtFiles = dtTmp
        End Sub

    End Class

    '----------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 図面符号の順序を認識するキーの型を記述するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class SignNumSortKey
        Implements IComparable

        ''' <summary>キー情報の数値由来部分</summary>
        Private m_intNum As Integer = -1
        ''' <summary>各キー同士を判定、あるいはソートする対象となる符号の数値由来部分</summary>
        Private m_strSubNum As String = ""
        ''' <summary>各キー同士を判定、あるいはソートする対象となる符号の文字由来部分</summary>
        Private m_strAlpha As String = ""
        ''' <summary>生成元符号(トリミング未)</summary>
        Private m_strBaseSignNum As String = ""
        ''' <summary>格納した符号の開始パターン</summary>
        Private m_ptn As NUM_PATTERN = NUM_PATTERN.UnKnown

        ''' <summary>
        ''' Splits the sign into parts. "12a" gives NumFirst with number 12 and sub "a". "A12-3"
        ''' gives AlphaNum with alpha "A", number 12 and sub "-3". "A" alone gives AlphaNum with the
        ''' number left at -1. A sign starting with neither a digit nor a letter stays UnKnown with
        ''' number -1. Nothing is treated as "" by the concatenation.
        ''' </summary>
        Public Sub New(ByVal strSignNum As String)
            m_strBaseSignNum = strSignNum
            ' \d in .NET matches any Unicode decimal digit, full-width ones included, so the
            ' digits pass through ConvNarrowChar before parsing.
            Dim mtcSign As Match = Regex.Match("" & strSignNum, "^(\d+)(.*)$")
            If mtcSign.Success Then
                Dim strNum As String = "" & mtcSign.Groups(1).Value
                Dim strSub As String = "" & mtcSign.Groups(2).Value
                ' A failed TryParse, such as a digit run too long for Integer, sets m_intNum to 0
                ' and leaves the pattern UnKnown and the sub part "".
                If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strNum), m_intNum) Then
                    m_strSubNum = strSub
                    m_ptn = NUM_PATTERN.NumFirst
                End If
            Else
                mtcSign = Regex.Match("" & strSignNum, "^([A-Za-zＡ-Ｚａ-ｚ]+)(\d*)(.*)$")
                If mtcSign.Success Then
                    Dim strAlpha As String = "" & mtcSign.Groups(1).Value
                    Dim strNum As String = "" & mtcSign.Groups(2).Value
                    Dim strSub As String = "" & mtcSign.Groups(3).Value
                    ' An empty digit group is accepted without parsing, keeping the number at -1;
                    ' a non-empty group that fails to parse sets it to 0 and leaves the pattern
                    ' UnKnown.
                    If strNum = "" OrElse Integer.TryParse(clsUtil_CW.ConvNarrowChar(strNum), m_intNum) Then
                        m_ptn = NUM_PATTERN.AlphaNum
                        m_strAlpha = strAlpha
                        m_strSubNum = strSub
                    End If
                End If
            End If
        End Sub

        ''' <summary>キー情報の数値由来部分</summary>
        Private ReadOnly Property NumPart As Integer
            Get
                ' Private read-only views of the parts parsed in the constructor; none of them
                ' change after construction.
                Return m_intNum
            End Get
        End Property
        ''' <summary>各キー同士を判定、あるいはソートする対象となる符号の数値由来部分</summary>
        Private ReadOnly Property SubNumPart As String
            Get
                Return m_strSubNum
            End Get
        End Property
        ''' <summary>各キー同士を判定、あるいはソートする対象となる符号の文字由来部分</summary>
        Private ReadOnly Property AlphaPart As String
            Get
                Return m_strAlpha
            End Get
        End Property
        ''' <summary>格納した符号の開始パターン</summary>
        Private ReadOnly Property NumPattern As NUM_PATTERN
            Get
                Return Me.m_ptn
            End Get
        End Property
        ''' <summary>生成元符号(トリミング未)</summary>
        Private ReadOnly Property OriginalSign As String
            Get
                Return Me.m_strBaseSignNum
            End Get
        End Property

    End Class
    
End Class

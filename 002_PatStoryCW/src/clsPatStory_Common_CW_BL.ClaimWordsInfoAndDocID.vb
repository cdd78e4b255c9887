' Keeps user-edited word lists (except words with a match type, accept words, units, chemical
' signs) and two alert limits in DataTables, and stores them in a versioned XML file. The
' constructor builds empty tables through SetInit and then, by default, loads the file with
' GetClaimWordsInfo, which upgrades older formats. The Add, Del and Clear methods change only the
' in-memory tables; nothing reaches disk until SaveClaimWordsInfo runs, either directly or through
' XMLFileName. The accept-pattern cache is reset each time the accept list is replaced or changed.
' PatentDocID turns a typed patent number into ID, document ID, search key, kind and country
' strings, and DocItemNo splits an item label into its text and its numeric part.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Web


Partial Public Class clsPatStory_Common_CW_BL

#Region "入力追加語クラス"
    Partial Public Class ClaimWordsInfo
        ''' <summary>
        ''' Current stored-format version, 4.7. SetInit copies it into m_verCurrent,
        ''' SaveClaimWordsInfo stamps that value into the VERSION table, and GetClaimWordsInfo
        ''' compares a file's version against fixed thresholds to decide which upgrades to run.
        ''' </summary>
        Private Const CLAIM_WORD_INFO_CURRENT_VERSION_MAJOR As Integer = 4
        Private Const CLAIM_WORD_INFO_CURRENT_VERSION_MINOR As Integer = 7

        ''' <summary>
        ''' Display names for the four except-word match types. GetExceptTypeName and
        ''' GetExceptTypeByName map between these names and the EXCEPT_TYPE codes, which are stored
        ''' as strings in the KEY_EXCEPT_TYPE column.
        ''' </summary>
        Private Const EXCEPT_TYPE_EQUAL As String = "语句和此语一致时"
        Private Const EXCEPT_TYPE_START As String = "语句从此语开始时"
        Private Const EXCEPT_TYPE_FINISH As String = "语句以此语结束时"
        Private Const EXCEPT_TYPE_INCLUDE As String = "语句里包含此语时"

        ''' <summary>
        ''' CreateEmptyClaimWordsInfoTables and loading both replace these tables with new objects
        ''' rather than clearing them. A table reference handed out earlier by a property still
        ''' points at the old object after a reload.
        ''' </summary>
        Private m_dtExcept As DataTable
        Private m_dtAccept As DataTable
        Private m_dtAlertInfo As DataTable  '20200901
        Private m_dtUnit As DataTable
        Private m_dtChemSign As DataTable
        Private m_verCurrent As Version

        ''' <summary>
        ''' Cached accept pattern. Nothing means GetAcceptPtn must rebuild it on the next AcceptPtn
        ''' read.
        ''' </summary>
        Private m_strAcceptPtn As String = Nothing
        ''' <summary>
        ''' クレームの構文からクレーム項番*_（連続タイトル語）を抽出する
        ''' </summary>
        ''' <param name="blnFillInfo">初度呼出時はTrueでセット。再呼出時にセットしない場合はFalse。</param>
        ''' <remarks></remarks>
        Public Sub New(Optional blnFillInfo As Boolean = True)
            ' The tables exist as soon as SetInit has run. With blnFillInfo False the object keeps
            ' the empty tables and the 4.7 version until GetClaimWordsInfo is called.
            Call SetInit()
            If (blnFillInfo) Then
                Call GetClaimWordsInfo()
            End If
            Exit Sub
        End Sub

        ''' <summary>
        ''' 自由に設定する除外語の情報テーブルを返す
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property dtExcept() As DataTable
            Get
                ' Returns the live table, so edits made through the result change the stored
                ' except words and are written by the next SaveClaimWordsInfo.
                dtExcept = m_dtExcept
            End Get
        End Property

#Region "AcceptWords"
        ''' <summary>
        ''' 自由に設定する同義語の情報テーブルを返す
        ''' </summary>
        ''' <param name="blnAddProgrammedWord">暫定仕様の語を追加してコピーを返すならTrue</param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property dtAccept(Optional blnAddProgrammedWord As Boolean = True) As DataTable
            Get
                ' Returns a copy, so changes to the result never reach m_dtAccept and never clear
                ' the cached AcceptPtn. To change the list, use AddAcceptWord or ClearAcceptWord.
                dtAccept = m_dtAccept.Copy
            End Get
        End Property
#End Region

        ''' <summary>
        ''' ユーザー定義の単位の情報テーブルを返す
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property dtUnit() As DataTable
            Get
                dtUnit = m_dtUnit
            End Get
        End Property

        ''' <summary>
        ''' ユーザー定義の化学記号の情報テーブルを返す
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property dtChemSign() As DataTable
            Get
                dtChemSign = m_dtChemSign
            End Get
        End Property

        ''' <summary>
        ''' 誤字アラートの比率【エラー】変更ーを保存します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Limit_E() As Integer '20200901
            Get
                ' Reads row 0 of m_dtAlertInfo, whose columns are String. With Option Strict Off
                ' the text is converted to Integer here, and the setter stores the number back as
                ' text. The change stays in memory until SaveClaimWordsInfo.
                Limit_E = m_dtAlertInfo.Rows(0).Item(KEY_LEVEL_E_RATIO_LIMIT)
            End Get
            Set(value As Integer)
                m_dtAlertInfo.Rows(0).Item(KEY_LEVEL_E_RATIO_LIMIT) = value
            End Set
        End Property

        ''' <summary>
        ''' 誤字アラートの比率【ワーニング】を保存します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Limit_W() As Integer '20200901
            Get
                Limit_W = m_dtAlertInfo.Rows(0).Item(KEY_LEVEL_W_RATIO_LIMIT)
            End Get
            Set(value As Integer)
                m_dtAlertInfo.Rows(0).Item(KEY_LEVEL_W_RATIO_LIMIT) = value
            End Set
        End Property


        Private m_strPrefixPtn As String = Nothing

        ''' <summary>
        ''' 連続タイトル語の前の項番文字パターンを返す。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PrefixPtn() As String
            Get
                ' Lazy build: the first read calls GetPrefixPtn to fill m_strPrefixPtn, and later
                ' reads return the cached string.
                If (m_strPrefixPtn Is Nothing) Then
                    Call GetPrefixPtn()
                End If
                PrefixPtn = m_strPrefixPtn
                Exit Property
            End Get
        End Property

        ''' <summary>
        ''' 除外語にしない連続タイトル語のパターンを返す。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AcceptPtn() As String
            Get
                ' The pattern is rebuilt only when m_strAcceptPtn is Nothing. AddAcceptWord,
                ' ClearAcceptWord and GetClaimWordsInfo set it to Nothing whenever the accept list
                ' changes.
                If (m_strAcceptPtn Is Nothing) Then
                    Call GetAcceptPtn()
                End If
                AcceptPtn = m_strAcceptPtn
                Exit Property
            End Get
        End Property

        ''' <summary>
        ''' XMLファイル名を返す。必要ならばファイルを作成
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XMLFileName() As String
            Get
                ' Reading this property can write to disk. If the file is missing, the current
                ' in-memory tables are saved to create it, so the path exists afterwards unless
                ' the save throws.
                XMLFileName = GetXMLFileName()
                If (IO.File.Exists(XMLFileName) = False) Then
                    Call SaveClaimWordsInfo()
                End If
                Exit Property
            End Get
        End Property

        ''' <summary>
        ''' 請求項内の各項の項番取得処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub GetClaimWordsInfo()
            ' ds only serves as the load container; the tables read into it become the member
            ' tables.
            Dim ds As New DataSet

            Dim row As DataRow  '行情報
            Dim strXMLFileName As String  'ＸＭＬファイル名
            Dim dt As DataTable
            Dim blnIsNew As Boolean = True
            Dim verTemp As Version

            Try
                ' Starting from empty tables means that any table the file lacks, such as units
                ' and chemical signs before 4.4, is left as an empty table with the expected
                ' columns.
                Call CreateEmptyClaimWordsInfoTables()
                strXMLFileName = IO.Path.Combine(clsUtil_CW.GetAppUserPath("PatStoryCW"), XML_CLAIM_WORDS_INFO)
                If (IO.File.Exists(strXMLFileName) = True) Then
                    blnIsNew = False
                    ' ReadSchema restores the column types and table names that SaveClaimWordsInfo
                    ' wrote with WriteSchema.
                    ds.ReadXml(strXMLFileName, XmlReadMode.ReadSchema)

                    dt = ds.Tables("VERSION")

                    ' The first row of VERSION gives the version of the stored format. If the
                    ' table or the row is missing, the exception goes to the Catch, which throws
                    ' away everything loaded and passes the exception on.
                    row = dt.Rows(0)
                    verTemp = New Version(row.Item("MAJOR"), row.Item("MINOR"))

                    m_dtExcept = ds.Tables(TABLE_EXCEPT_WORDS)
                    ' Older files may lack the use column, so it is added here. The loop then
                    ' fills blanks: a missing use flag becomes True and a missing type becomes
                    ' "include", so such rows act as active contains-matches. Prefixing with ""
                    ' turns a DBNull into "" for the test.
                    If (m_dtExcept.Columns.Contains(KEY_USE) = False) Then
                        m_dtExcept.Columns.Add(KEY_USE, GetType(String))
                    End If
                    For Each row In m_dtExcept.Rows
                        If ("" & row.Item(KEY_USE) = "") Then row.Item(KEY_USE) = clsUtil_CW.ConvBlnToStr(True)
                        If ("" & row.Item(KEY_EXCEPT_TYPE) = "") Then row.Item(KEY_EXCEPT_TYPE) = CStr(EXCEPT_TYPE.EXCEPT_TYPE_INCLUDE)
                    Next
                    ' Commits the back-filled values so they do not remain as pending row changes.
                    m_dtExcept.AcceptChanges()

                    m_dtAccept = ds.Tables(TABLE_ACCEPT_WORDS)
                    m_dtAlertInfo = ds.Tables(TABLE_ALERT_INFO) '20200901
                    ' Example: a 4.3 file keeps the empty unit and chemical-sign tables from
                    ' CreateEmptyClaimWordsInfoTables, while a 4.4 or later file supplies its own.
                    If (verTemp >= New Version(4, 4)) Then
                        m_dtUnit = ds.Tables(TABLE_UNIT)
                        m_dtChemSign = ds.Tables(TABLE_CHEM_SIGN)
                    End If

                    ' For files older than 4.6 the old initial words are removed and the file is
                    ' rewritten once the 4.7 upgrade below has run. m_verCurrent is set to 4.7 because
                    ' SaveClaimWordsInfo writes m_verCurrent into the VERSION table.
                    If (verTemp < New Version(4, 6)) Then
                        Call RemoveInitWordBeforeVer4_6()
                        m_verCurrent = New Version(4, 7)
                    End If

                    ' This still tests the version read from the file, not m_verCurrent, so a file
                    ' older than 4.6 passes through both blocks before its save.
                    If (verTemp < New Version(4, 7)) Then
                        Call AddSystemExceptWord()
                        Call DelSystemExceptWord()
                    End If

                    If (verTemp < New Version(4, 6)) Then
                        Call SaveClaimWordsInfo()
                    End If

                Else
                    ' On a first run with no file, only the system except words are added. Nothing
                    ' is written until SaveClaimWordsInfo runs, for example through XMLFileName.
                    Call AddSystemExceptWord()
                End If

                Exit Sub
            Catch ex As Exception
                ' Any read error discards what was loaded so far, leaves empty tables in place of
                ' partly read ones and is passed on, so no save overwrites the file with them.
                Call CreateEmptyClaimWordsInfoTables()
                Throw
            Finally
                ' Runs on success and on failure alike, so the next AcceptPtn read rebuilds the
                ' pattern from whichever accept table is now in place.
                m_strAcceptPtn = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Turns a stored type code (an EXCEPT_TYPE value as a string) into its display name. Any
        ''' unknown or blank code gives "".
        ''' </summary>
        Public Function GetExceptTypeName(ByVal strType As String) As String
            Select Case strType
                Case CStr(EXCEPT_TYPE.EXCEPT_TYPE_EQUAL)
                    GetExceptTypeName = EXCEPT_TYPE_EQUAL
                Case CStr(EXCEPT_TYPE.EXCEPT_TYPE_START)
                    GetExceptTypeName = EXCEPT_TYPE_START
                Case CStr(EXCEPT_TYPE.EXCEPT_TYPE_FINISH)
                    GetExceptTypeName = EXCEPT_TYPE_FINISH
                Case CStr(EXCEPT_TYPE.EXCEPT_TYPE_INCLUDE)
                    GetExceptTypeName = EXCEPT_TYPE_INCLUDE
                Case Else
                    GetExceptTypeName = ""
            End Select
        End Function

        ''' <summary>
        ''' 除外語の種類の名称を取得
        ''' </summary>
        ''' <param name="strName">除外語の種類名</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetExceptTypeByName(ByVal strName As String) As String
            ' Inverse of GetExceptTypeName: turns a display name back into the code string, and
            ' gives "" for any other name. A round trip from a known code therefore returns the
            ' same code.
            Select Case strName
                Case EXCEPT_TYPE_EQUAL
                    GetExceptTypeByName = CStr(EXCEPT_TYPE.EXCEPT_TYPE_EQUAL)
                Case EXCEPT_TYPE_START
                    GetExceptTypeByName = CStr(EXCEPT_TYPE.EXCEPT_TYPE_START)
                Case EXCEPT_TYPE_FINISH
                    GetExceptTypeByName = CStr(EXCEPT_TYPE.EXCEPT_TYPE_FINISH)
                Case EXCEPT_TYPE_INCLUDE
                    GetExceptTypeByName = CStr(EXCEPT_TYPE.EXCEPT_TYPE_INCLUDE)
                Case Else
                    GetExceptTypeByName = ""
            End Select
        End Function



        ''' <summary>
        ''' 除外語を追加します。すでに存在していたら何もしません
        ''' </summary>
        ''' <param name="strWord"></param>
        ''' <param name="strType"></param>
        ''' <param name="blnUse"></param>
        ''' <returns>追加に成功したらTrue</returns>
        ''' <remarks></remarks>
        Public Function AddExceptWord(ByVal strWord As String, ByVal strType As String, ByVal blnUse As Boolean) As Boolean
            Dim rowArray() As DataRow = Nothing     '検索条件に一致した行のデータ
            Dim row As DataRow      '行情報
            Dim pWordWord As String
            Dim pType As String

            AddExceptWord = False

            ' The trimmed word is the key, and the match uses the word only. If the same word
            ' already exists with another type or use flag, it counts as present: the function
            ' returns False and changes nothing. A blank word is not filtered out and is stored as
            ' "".
            pWordWord = Trim(strWord)
            pType = strType

            rowArray = (From exceptRow As DataRow In m_dtExcept.Rows Where (exceptRow.Item(KEY_WORD) = pWordWord)).ToArray()

            '一致する行がない場合、Exceptテーブルに行を追加
            If (rowArray.Length = 0) Then
                row = m_dtExcept.NewRow
                row.Item(KEY_USE) = clsUtil_CW.ConvBlnToStr(blnUse)
                row.Item(KEY_WORD) = pWordWord
                row.Item(KEY_EXCEPT_TYPE) = CStr(pType)
                m_dtExcept.Rows.Add(row)
                ' Committed at once so the table carries no pending row states; the row reaches
                ' the file only through SaveClaimWordsInfo.
                m_dtExcept.AcceptChanges()
                AddExceptWord = True
            End If


            Exit Function
        End Function

        ''' <summary>
        ''' 同義語を追加します。すでに存在していたら何もしません。
        ''' </summary>
        ''' <param name="strWord"></param>
        ''' <remarks></remarks>
        Public Sub AddAcceptWord(ByVal strWord As String)
            Dim rowArr() As DataRow
            Dim row As DataRow
            Dim pstrWordWord As String

            pstrWordWord = strWord
            pstrWordWord = Trim(pstrWordWord)

            ' Blank or all-space input is ignored, and existing rows are compared against the
            ' trimmed word.
            If (pstrWordWord <> "") Then
                rowArr = (From acceptRow As DataRow In m_dtAccept.Rows Where (acceptRow.Item(KEY_WORD) = pstrWordWord)).ToArray()
                If (rowArr.Length = 0) Then
                    row = m_dtAccept.NewRow
                    row.Item(KEY_WORD) = Trim(pstrWordWord)
                    m_dtAccept.Rows.Add(row)
                    m_dtAccept.AcceptChanges()
                    ' A new word invalidates the cached pattern so that the next AcceptPtn read
                    ' includes it.
                    m_strAcceptPtn = Nothing
                End If
            End If


            Exit Sub
        End Sub

        ''' <summary>
        ''' 単位を追加します。すでに存在していても新たに追加します。
        ''' </summary>
        ''' <param name="strUnit"></param>
        ''' <remarks></remarks>
        Public Sub AddUnit(ByVal strUnit As String)
            Dim row As DataRow
            Dim pstrWordWord As String

            pstrWordWord = strUnit
            pstrWordWord = Trim(pstrWordWord)

            ' There is no duplicate check: calling AddUnit twice with "mm" leaves two "mm" rows.
            If (pstrWordWord <> "") Then
                row = m_dtUnit.NewRow
                row.Item(KEY_WORD) = Trim(pstrWordWord)
                m_dtUnit.Rows.Add(row)
                m_dtUnit.AcceptChanges()
            End If


            Exit Sub
        End Sub

        ''' <summary>
        ''' 化学記号を追加します。すでに存在していても新たに追加します。
        ''' </summary>
        ''' <param name="strSign"></param>
        ''' <remarks></remarks>
        Public Sub AddChemSign(ByVal strSign As String)
            Dim row As DataRow
            Dim pstrWordWord As String

            pstrWordWord = strSign
            pstrWordWord = Trim(pstrWordWord)

            ' As in AddUnit, blank input is skipped, but duplicates are kept: each call adds a row.
            If (pstrWordWord <> "") Then
                row = m_dtChemSign.NewRow
                row.Item(KEY_WORD) = Trim(pstrWordWord)
                m_dtChemSign.Rows.Add(row)
                m_dtChemSign.AcceptChanges()
            End If

            Exit Sub
        End Sub

        ''' <summary>
        ''' 除外語を全消去
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearExceptWord()

            ' Unlike ClearAcceptWord, this resets no cached pattern.
            m_dtExcept.Rows.Clear()
            m_dtExcept.AcceptChanges()


            Exit Sub
        End Sub

        ''' <summary>
        ''' 同義語を全消去
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearAcceptWord()

            m_dtAccept.Rows.Clear()
            m_dtAccept.AcceptChanges()
            ' Without this reset, AcceptPtn would keep returning a pattern built from the words
            ' just cleared.
            m_strAcceptPtn = Nothing


            Exit Sub
        End Sub

        ''' <summary>
        ''' 単位を全消去
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearUnit()

            m_dtUnit.Rows.Clear()
            m_dtUnit.AcceptChanges()


            Exit Sub
        End Sub

        ''' <summary>
        ''' 化学記号を全消去
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearChemSign()

            m_dtChemSign.Rows.Clear()
            m_dtChemSign.AcceptChanges()


            Exit Sub
        End Sub

        ''' <summary>
        ''' 請求項内の各項の項番を保存
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SaveClaimWordsInfo()
            ' A fresh DataSet is built on each save. The loaded tables still belong to the DataSet
            ' they were read into, and a DataTable can belong to only one DataSet, so Merge copies
            ' them into ds instead of adding them.
            Dim ds As New DataSet

            Dim strXMLFileName As String  'ＸＭＬファイル名
            Dim dt As DataTable

            strXMLFileName = GetXMLFileName()

            ds.DataSetName = DATASET_CLAIM_WORDS_INFO

            ' The VERSION table comes from m_verCurrent, so a save always stamps the version held
            ' in memory, not the version that was read from the file.
            dt = GetdtVersion(m_verCurrent)
            ds.Merge(dt)

            ds.Merge(m_dtExcept)
            ds.Merge(m_dtAccept)
            ds.Merge(m_dtAlertInfo)
            ds.Merge(m_dtUnit)
            ds.Merge(m_dtChemSign)

            ' WriteSchema keeps the column types and table names so GetClaimWordsInfo can read the
            ' file back with ReadSchema; an existing file is overwritten.
            ds.WriteXml(strXMLFileName, XmlWriteMode.WriteSchema)

            Exit Sub
        End Sub

        ''' <summary>
        ''' 除外語を削除します。ヒットする行がなければ何もしません
        ''' </summary>
        ''' <param name="strWord"></param>
        ''' <param name="strType"></param>
        ''' <param name="blnUse"></param>
        ''' <returns>成功したらTrue</returns>
        ''' <remarks></remarks>
        Public Function DelExceptWord(ByVal strWord As String, ByVal strType As String, ByVal blnUse As Boolean) As Boolean
            Dim rowArray() As DataRow   '検索条件に一致した行のデータ
            Dim row As DataRow

            DelExceptWord = False
            Dim pWordWord As String
            Dim pType As String = strType

            pWordWord = Trim(strWord)

            ' Matching is by trimmed word only, and strType and blnUse do not narrow it. Every row
            ' holding that word is removed, whatever its type.
            rowArray = (From exceptRow As DataRow In m_dtExcept.Rows Where (exceptRow.Item(KEY_WORD) = pWordWord)).ToArray()
            If (rowArray.Length = 0) Then
                'rowが見つからない場合、何もしないで抜ける
                Exit Function
            End If

            ' The loop runs over the array, not over m_dtExcept.Rows, so removing rows does not
            ' change the collection being iterated.
            For Each row In rowArray
                '行を削除する処理
                m_dtExcept.Rows.Remove(row)
            Next
            m_dtExcept.AcceptChanges()

            DelExceptWord = True

            Exit Function
        End Function
#Region "Initialize"
        ''' <summary>
        ''' 初期化
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetInit()

            ' The version is set before the tables, so a save from a freshly built object stamps
            ' 4.7.
            m_verCurrent = New Version(CLAIM_WORD_INFO_CURRENT_VERSION_MAJOR, CLAIM_WORD_INFO_CURRENT_VERSION_MINOR)

            Call CreateEmptyClaimWordsInfoTables()

            Exit Sub

        End Sub

        ''' <summary>
        ''' 空の請求項内語句情報クラス内の変数をセットする
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CreateEmptyClaimWordsInfoTables()
            ' Every column is String, including the two alert limits that Limit_E and Limit_W
            ' expose as Integer.
            m_dtExcept = New Data.DataTable()
            m_dtExcept.TableName = TABLE_EXCEPT_WORDS
            m_dtExcept.Columns.Add(KEY_USE, GetType(String))
            m_dtExcept.Columns.Add(KEY_WORD, GetType(String))
            m_dtExcept.Columns.Add(KEY_EXCEPT_TYPE, GetType(String))
            m_dtExcept.AcceptChanges()

            m_dtAccept = New Data.DataTable()
            m_dtAccept.TableName = TABLE_ACCEPT_WORDS
            m_dtAccept.Columns.Add(KEY_WORD, GetType(String))
            m_dtAccept.AcceptChanges()

            m_dtUnit = New Data.DataTable()
            m_dtUnit.TableName = TABLE_UNIT
            m_dtUnit.Columns.Add(KEY_WORD, GetType(String))
            m_dtUnit.AcceptChanges()

            m_dtChemSign = New Data.DataTable()
            m_dtChemSign.TableName = TABLE_CHEM_SIGN
            m_dtChemSign.Columns.Add(KEY_WORD, GetType(String))
            m_dtChemSign.AcceptChanges()

            m_dtAlertInfo = New Data.DataTable()
            m_dtAlertInfo.TableName = TABLE_ALERT_INFO
            m_dtAlertInfo.Columns.Add(KEY_LEVEL_E_RATIO_LIMIT, GetType(String))
            m_dtAlertInfo.Columns.Add(KEY_LEVEL_W_RATIO_LIMIT, GetType(String))
            ' Run before AcceptChanges so the initial alert data counts as original, unchanged
            ' rows. Limit_E and Limit_W read row 0 of this table.
            AddInitAlertInfo()
            m_dtAlertInfo.AcceptChanges()
        End Sub


#End Region


    End Class
#End Region

#Region "文献番号クラス"
    ''' <summary>
    ''' 文献番号クラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class PatentDocID


#Region "外国"
#End Region

        ''' <summary>
        ''' Normalizes the input, matches it against a pattern, and then chooses a branch by which
        ''' groups matched: Japanese typed number, international or US publication, or registration
        ''' and foreign number. The members m_strAssort, m_strID, m_strDocID, m_strSearchKey,
        ''' m_strPrefix and m_strCountry are written only at the end. Any failed parse or unknown
        ''' domestic type jumps to GetDocID_Exit and leaves them as they were.
        ''' </summary>
        Private Sub GetDocID(ByVal strPatentNo As String, ByVal blnIsTokkyo As Boolean, ByVal blnExact As Boolean)
            Dim lngDocNo As Long
            Dim regResult As Match
            Dim strAssort As String = ""
            Dim strNoType As String = ""
            Dim intNenGou As Integer
            Dim strPtnTmp As String
            ' A local variable despite its m_ prefix. It starts as the Japanese country key, and
            ' only the foreign type cases change it.
            Dim m_strCC As String = ""
            Dim strNen2 As String = ""
            Dim tmp As String = ""
            Dim strSSToH As String
            Dim strPtn As String
            Dim strNumNendoGou As String = ""
            Dim strNum As String = ""
            Dim strDocID As String = ""
            Dim strSearchKey As String = ""

            m_strCC = DOC_COUNTRY_JP_KEY
            If (blnExact = True) Then
                ' Exact mode accepts only a bare number of six or more digits, captured in the
                ' group named "11". All other groups are then empty, so control always reaches the
                ' last branch.
                strPtn = "^\s*(?<11>\d{6,})\s*$"
            Else
                strPtn = DOC_NO_PATTERN
            End If

            'strPatentNoを整形する前処理 [2020.03.03]
            strPatentNo = HttpUtility.HtmlDecode(strPatentNo)
            strPatentNo = UCase(clsUtil_CW.ConvNarrowChar(strPatentNo))
            strPatentNo = clsUtil_CW.ConvHyphen(strPatentNo)
            strPatentNo = System.Text.RegularExpressions.Regex.Replace("" & strPatentNo, "\s+", "")    '全角／半角空白を削除 [2020.03.03]
            strPatentNo = System.Text.RegularExpressions.Regex.Replace("" & strPatentNo, "(号(说明书)?|第)", "")    '号、号说明书、第を削除 [2020.03.03]

            ' The era characters 昭 and 平 become the letters S and H so the pattern sees an era
            ' letter.
            strPatentNo = Replace(strPatentNo, "昭", "S")  '一応念の為 [2020.03.03]
            strPatentNo = Replace(strPatentNo, "平", "H")  '一応念の為 [2020.03.03]

            regResult = System.Text.RegularExpressions.Regex.Match("" & strPatentNo, strPtn)


            If (regResult.Success = True) Then
                ' Group 11 holds the number. If it is empty, or too long for a Long, TryParse
                ' fails and nothing is stored.
                strNumNendoGou = "" & regResult.Groups(11).Value
                If (Long.TryParse(strNumNendoGou, lngDocNo) = False) Then GoTo GetDocID_Exit

                ' The domestic type name is the join of groups 2 and 3; a non-empty join selects
                ' the Japanese-number branch.
                strNoType = "" & regResult.Groups(2).Value & regResult.Groups(3).Value

                If ("" <> strNoType) Then
                    strPtnTmp = "" & regResult.Groups(4).Value
                    strSSToH = "" & regResult.Groups(5).Value
                    ' Without an era letter the year is padded to four digits ("2005" gives
                    ' "2005-"). With a letter it is padded to two ("H" and "5" give "H05-").
                    If ("" = strPtnTmp) Then
                        If (Integer.TryParse(strSSToH, intNenGou) = True) Then
                            strNen2 = Format(intNenGou, "0000") & "-"
                        Else
                            GoTo GetDocID_Exit
                        End If
                    Else
                        If (Integer.TryParse(strSSToH, intNenGou) = True) Then
                            strNen2 = strPtnTmp & Format(intNenGou, "00") & "-"
                        Else
                            GoTo GetDocID_Exit
                        End If
                    End If

                    ' A type name not listed here exits with nothing stored. Publications map to
                    ' kind A or U, examined types to B or Y, and application types to their KEY
                    ' constants.
                    Select Case (strNoType)
                        Case DOC_TYPE_TOKKYO_SHUTSUGAN_NAME
                            strAssort = DOC_TYPE_TOKKYO_SHUTSUGAN_KEY

                        Case DOC_TYPE_TOKKYO_KOUKAI_NAME
                            strAssort = "A"

                        Case DOC_TYPE_TOKKYO_KOUKOKU_NAME
                            strAssort = "B"

                        Case DOC_TYPE_TOKKYO_KOUHYOU_NAME
                            strAssort = "A"

                        Case DOC_TYPE_JITSUYOU_SHUTSUGAN_NAME
                            strAssort = DOC_TYPE_JITSUYOU_SHUTSUGAN_KEY

                        Case DOC_TYPE_JITSUYOU_KOUKAI_NAME
                            strAssort = "U"

                        Case DOC_TYPE_JITSUYOU_KOUKOKU_NAME
                            strAssort = "Y"

                        Case DOC_TYPE_JITSUYOU_KOUHYOU_NAME
                            strAssort = "U"

                        Case Else
                            GoTo GetDocID_Exit

                    End Select
                    tmp = strNoType

                    strDocID = strNen2
                    strSearchKey = strNen2

                    ' Example: era H, year 5, number 12345 give ID, DocID and search key all equal
                    ' to "H05-012345".
                    strNumNendoGou = Format(lngDocNo, "000000")
                Else
                    strPtnTmp = "" & regResult.Groups(6).Value
                    If (strPtnTmp <> "") Then
                        Select Case (strPtnTmp)
                            Case DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME, _
                                 "WO" '[2020.03.03]
                                tmp = DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME

                                '国際段階は"WO"で存在する [2014.09.17]
                                strAssort = "A1"

                            Case DOC_TYPE_TOKKYO_WO2_NAME
                                tmp = DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME

                                '国際段階は"WO"で存在する [2014.09.17]
                                strAssort = "A1"

                            Case DOC_TYPE_F_WO_A1_NAME
                                ' Unlike the other results, m_blnIsForeign is written at once,
                                ' before the year in group 7 is checked.
                                m_blnIsForeign = True
                                strAssort = "A"
                                m_strCC = "WO"

                            Case DOC_TYPE_F_US_A1_NAME
                                m_blnIsForeign = True
                                strAssort = "A1"
                                m_strCC = DOC_COUNTRY_US_KEY

                        End Select

                        strSSToH = "" & regResult.Groups(7).Value

                        If (Integer.TryParse(strSSToH, intNenGou) = True) Then
                            ' The length of the year text chooses the padding. "2005" stays "2005"
                            ' with no DocID prefix, while "05" stays "05" with the prefix "WO".
                            If (Len(strSSToH) > 2) Then
                                strNum = "0000"
                                strDocID = ""
                            Else
                                strNum = "00"
                                strDocID = "WO"
                            End If

                            strNen2 = Format(intNenGou, strNum)


                            ' Example for a re-publication type with number 1234: year "05" gives
                            ' ID "05/001234", DocID "WO05-001234" and search key "WO05/001234".
                            ' Year "2005" gives "2005/001234", "2005-001234" and "WO2005/001234".
                            Select Case (strPtnTmp)
                                Case DOC_TYPE_F_WO_A1_NAME, _
                                     DOC_TYPE_F_US_A1_NAME
                                    tmp = strPtnTmp
                                    strDocID = strNen2

                                Case Else
                                    strDocID = strDocID & strNen2 & "-"
                                    strNen2 = strNen2 & "/"
                            End Select

                            Select Case (strPtnTmp)
                                Case DOC_TYPE_TOKKYO_SAIKOUHYOU_NAME, _
                                     "WO", _
                                     DOC_TYPE_TOKKYO_WO2_NAME, _
                                     DOC_TYPE_F_WO_A1_NAME
                                    strSearchKey = "WO" & strSSToH & "/"
                                    strNumNendoGou = Format(lngDocNo, "000000")
                                Case Else
                                    ' Example for a US A1 number with year 2005 and number 123: ID
                                    ' and DocID become "20050000123", but the search key becomes
                                    ' just "0000123", because its prefix stays "".
                                    strNumNendoGou = Format(lngDocNo, "0000000")
                            End Select
                        Else
                            GoTo GetDocID_Exit
                        End If
                    Else
                        '外国、不定
                        strPtnTmp = "" & regResult.Groups(9).Value

                        ' When group 9 is empty, which is always the case in exact mode,
                        ' blnIsTokkyo selects patent registration. Otherwise the Case Else below
                        ' treats the number as a utility model registration.
                        If (strPtnTmp = "") Then
                            If (blnIsTokkyo = True) Then
                                strPtnTmp = DOC_TYPE_TOKKYO_TOROKU_NAME
                            End If
                        End If

                        tmp = strPtnTmp

                        m_blnIsForeign = True

                        ' Seven-digit padding: 123456 becomes "0123456".
                        strNumNendoGou = Format(lngDocNo, "0000000")

                        Select Case (strPtnTmp)
                            Case DOC_TYPE_TOKKYO_TOROKU_NAME
                                m_blnIsForeign = False
                                strAssort = "B"

                            Case DOC_TYPE_F_US_B_NAME
                                strAssort = DOC_TYPE_F_US_AB_KEY
                                m_strCC = DOC_COUNTRY_US_KEY

                            Case DOC_TYPE_F_EP_A1_NAME
                                strAssort = "A"
                                m_strCC = DOC_COUNTRY_EP_KEY

                            Case DOC_TYPE_F_EP_B1_NAME
                                strAssort = "B"
                                m_strCC = DOC_COUNTRY_EP_KEY

                            Case DOC_TYPE_F_GB_A_NAME, _
                                 DOC_TYPE_F_GB_B_NAME
                                strAssort = "A"
                                m_strCC = DOC_COUNTRY_GB_KEY

                            Case DOC_TYPE_F_DE_A1_NAME, _
                                 DOC_TYPE_F_DE_A2_NAME
                                strAssort = "A"
                                m_strCC = DOC_COUNTRY_DE_KEY

                            Case DOC_TYPE_F_DE_B1_NAME
                                strAssort = "B"
                                m_strCC = DOC_COUNTRY_DE_KEY

                            Case DOC_TYPE_F_DE_B3_NAME, _
                                 DOC_TYPE_F_DE_C1_NAME
                                strAssort = "C"
                                m_strCC = DOC_COUNTRY_DE_KEY

                            Case DOC_TYPE_F_FR_A_NAME, _
                                DOC_TYPE_F_FR_A1_NAME, _
                                DOC_TYPE_F_FR_A2_NAME, _
                                DOC_TYPE_F_FR_A3_NAME, _
                                DOC_TYPE_F_FR_A4_NAME, _
                                DOC_TYPE_F_FR_A6_NAME, _
                                DOC_TYPE_F_FR_A7_NAME, _
                                DOC_TYPE_F_FR_A8_NAME
                                'フランスは書面入力のみ。申請公開の番号001A34321を番号030232321に変更で
                                'Id[A_JF]、30232321と入力します。
                                'Fr→11桁7桁目A、8桁目A1・A4は4。右から2桁目はAしか見当たりません。（Id[A_2]、30232321）
                                'Fr→11桁7桁目A、8桁目A3・A6は6。右から2桁目はAしか見当たりません。（Id[A_F]、30232321）
                                strAssort = "A"
                                m_strCC = DOC_COUNTRY_FR_KEY

                            ' Any other or empty type name is treated as a domestic utility model
                            ' registration, with the kind split at 3000001: 2999999 gives "Y" and
                            ' 3000001 gives "U". Exact mode input "1234567" with blnIsTokkyo False
                            ' gives "1234567" for all three strings and "U".
                            Case Else
                                m_blnIsForeign = False

                                tmp = DOC_TYPE_JITSUYOU_TOROKU_NAME
                                If (lngDocNo < 3000001) Then
                                    strAssort = "Y"
                                Else
                                    strAssort = "U"
                                End If

                        End Select
                    End If

                End If

                ' Each branch has left its own prefix in strNen2, strDocID and strSearchKey, and
                ' the padded number is appended to all three here.
                strNen2 = strNen2 & strNumNendoGou

                strDocID = strDocID & strNumNendoGou

                strSearchKey = strSearchKey & strNumNendoGou

                ' Reached only after every check has passed, so the stored members always come
                ' from one consistent parse.
                Me.m_strAssort = strAssort
                Me.m_strID = strNen2
                Me.m_strDocID = strDocID
                Me.m_strSearchKey = strSearchKey
                Me.m_strPrefix = tmp
                Me.m_strCountry = m_strCC

            End If
GetDocID_Exit:
            Exit Sub
        End Sub

        ''' <summary>
        ''' True only when the text ends in a hyphen followed by digits greater than 500000. For
        ''' example, "2005-500001" gives True and "2005-500000" gives False. No trailing hyphen and
        ''' number, or more digits than an Integer holds, gives False.
        ''' </summary>
        Private Function IsKouhyou(ByVal strDocNo As String) As Boolean
            Dim tmp As String
            Dim lngDocNo As Integer
            Dim mt As System.Text.RegularExpressions.Match

            tmp = clsUtil_CW.ConvHyphen(strDocNo)

            '半角ハイフン以降を抽出
            mt = System.Text.RegularExpressions.Regex.Match("" & tmp, "-(\d+)$")
            If (mt.Success = True) Then
                tmp = "" & mt.Groups(1).Value

                If (Integer.TryParse(tmp, lngDocNo) = True) Then
                    If (lngDocNo > 500000) Then
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

    End Class
#End Region

#Region "項目番号クラス"
    ''' <summary>
    ''' ID語と項目番号を切り離す
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DocItemNo

        Private m_strIDWord As String = ""
        Private m_strItemNo As String = ""
        Private m_strDisplayNo As String = ""
        Private m_intItemNum As Integer = 0

        Private m_blnIsNumeric As Boolean

        ''' <summary>
        ''' IDWord, ItemNo and DisplayNo keep the raw strings; only the numeric checks use the
        ''' ConvNarrowChar form. Example: "12a" gives IsNumeric False and ItemNumPart 12, "a1" gives
        ''' False and 0, and a digit run too long for an Integer gives True and 0.
        ''' </summary>
        Public Sub New(ByVal strIDWord As String, ByVal strItemNo As String)
            Dim mt As Match
            Dim strTemp As String = ""

            m_strIDWord = strIDWord
            m_strItemNo = strItemNo

            strTemp = "" & clsUtil_CW.ConvNarrowChar(m_strItemNo)

            m_blnIsNumeric = System.Text.RegularExpressions.Regex.IsMatch("" & strTemp, "^\d+$")

            mt = System.Text.RegularExpressions.Regex.Match("" & strTemp, "^\d+")
            If (mt.Success = False) Then
                m_intItemNum = 0
            ElseIf (Integer.TryParse(mt.Value, m_intItemNum) = False) Then
                m_intItemNum = 0
            End If

            ' Built from the raw, unconverted strings: ID word "X" and item "3" give "【X3】".
            m_strDisplayNo = "【" & m_strIDWord & m_strItemNo & "】"

        End Sub

        Public ReadOnly Property IDWord() As String
            Get
                IDWord = m_strIDWord
            End Get
        End Property

        Public ReadOnly Property ItemNo() As String
            Get
                ItemNo = m_strItemNo
            End Get
        End Property

        Public ReadOnly Property DisplayNo() As String
            Get
                DisplayNo = m_strDisplayNo
            End Get
        End Property

        ''' <summary>
        ''' A value of 0 means either no leading digits, an overflow, or a real leading "0";
        ''' IsNumeric and ItemNo are needed to tell these apart.
        ''' </summary>
        Public ReadOnly Property ItemNumPart() As Integer
            Get
                ItemNumPart = m_intItemNum
            End Get
        End Property
        Public ReadOnly Property IsNumeric() As Boolean
            Get
                IsNumeric = m_blnIsNumeric
            End Get
        End Property
    End Class
#End Region
End Class

' Defines shared enums for bibliography kinds, help, summary parts, figure and image kinds,
' rotation and file extensions, plus three helper types. SearchKeyWordHistory keeps an in-memory
' keyword list that LoadHistory fills from an XML file and AddHistory reorders, trims and writes
' back through SaveHistoryTable and KeepHistory. Loading and saving meet only through the XML
' file, the table name KEY_TABLE_NAME and the column KEY_KEYWORDS. PartialMatchPara holds the
' number of characters allowed to mismatch at the head and tail of a word, and its setters and
' constructor clamp each one into a fixed range.
Option Explicit On

#Region "インポート"
Imports System.IO
Imports System.Text.RegularExpressions
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL.SearchKeyWordHistory
Imports System.Xml
#End Region

Partial Public Class clsPatStory_Common_CW_BL

#Region "文献書誌区分"
    ''' <summary>
    ''' 文献書誌区分
    ''' </summary>
    Public Enum BIBLIOGRAPHY
        ''' <summary>
        ''' 特許書誌
        ''' </summary>
        PatentDoc
        ''' <summary>
        ''' 非特許書誌
        ''' </summary>
        NotPatentDoc
    End Enum

#End Region

#Region "ヘルプタイプ"
    ''' <summary>
    ''' ヘルプタイプ
    ''' </summary>
    Public Enum HELP_TYPE
        ''' <summary>
        ''' Form is 0 and Tips is 1.
        ''' </summary>
        Form ' 説明
        Tips
    End Enum
#End Region

#Region "概要タイプ"
    ''' <summary>
    ''' 概要タイプ
    ''' </summary>
    Public Enum SUMMARY
        ''' <summary>
        ''' 課題
        ''' </summary>
        Subject
        ''' <summary>
        ''' 解決法
        ''' </summary>
        Method
        ''' <summary>
        ''' 代表図
        ''' </summary>
        SelectFigure
        FormuraOrChemicalFormula
        ''' <summary>
        ''' An alias that shares the value 2 with SelectFigure, so the two names compare equal.
        ''' FormuraOrChemicalFormula above is 3.
        ''' </summary>
        FigureSelectionFigure = SelectFigure
    End Enum
#End Region

#Region "図表等タイプ"
    ''' <summary>
    ''' 図表等タイプ
    ''' </summary>
    Public Enum TABLE_ETC
        ''' <summary>
        ''' 表
        ''' </summary>
        Table
        ''' <summary>
        ''' 化学式
        ''' </summary>
        Chem
        ''' <summary>
        ''' 数式
        ''' </summary>
        Math
        ''' <summary>
        ''' 近似式
        ''' </summary>
        Math2
    End Enum
#End Region

#Region "検索検索ワード履歴"
    Partial Public Class SearchKeyWordHistory

        ' XML

        ' 履歴
        Public Sub LoadHistory()
            ' If the file is absent, the current list is left as it is.
            If File.Exists(m_strXML) Then
                Try
                    ' 初期化
                    m_lstKeyWords.Clear()

                    ' XMLを読み込む
                    Dim dsKey As New DataSet
                    ' ReadSchema reads the inline schema that SaveHistoryTable writes with
                    ' WriteSchema, so the two calls must keep using matching modes.
                    dsKey.ReadXml(m_strXML, XmlReadMode.ReadSchema)

                    ' テーブルを取得
                    Dim dt As DataTable = dsKey.Tables(KEY_TABLE_NAME)

                    ' テーブル分ループ
                    For inti = 0 To dt.Rows.Count - 1
                        ' Concatenating with an empty string turns each cell into a String before
                        ' it is added.
                        m_lstKeyWords.Add("" & dt.Rows(inti)(KEY_KEYWORDS))
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Moves the keyword to the front of the history and then rewrites the XML file. For
        ''' example, with "a  b" already stored, adding "a b" removes the old entry, because both
        ''' normalise to "a" LF "b".
        ''' </summary>
        Public Sub AddHistory(ByVal strKeyWords As String)
            ' 空白は許可されていなければ追加しない
            If Not AllowBlank AndAlso strKeyWords = "" Then
                ' Returns before saving, so a rejected blank leaves both the list and the file
                ' unchanged.
                Return
            End If

            ' 同じパターンの履歴を削除
            Dim lstSame As List(Of String) = m_lstKeyWords.FindAll(Function(x) GetKeyWordPtn(x) = GetKeyWordPtn(strKeyWords))
            For Each strKey As String In lstSame
                ' Each match is removed in turn, so several entries with the same text all go.
                m_lstKeyWords.Remove(strKey)
            Next

            ' 先頭に追加して保存
            m_lstKeyWords.Insert(0, strKeyWords)
            SaveHistoryTable()
        End Sub

        ''' <summary>
        ''' Trims each line, then collapses every run of whitespace (spaces, tabs, line breaks) into
        ''' one LF. For example, "a \t b" CR LF "c" becomes "a" LF "b" LF "c". The Split and Join
        ''' that follow give back the same string.
        ''' </summary>
        Private Function GetKeyWordPtn(ByVal strKeyWords As String) As String
            ' 行頭、行末の空白は削除
            Dim strRet As String = System.Text.RegularExpressions.Regex.Replace("" & clsUtil_CW.TrimMultiLine(strKeyWords), "\s+", vbLf)
            Dim strLine() As String = Split(strRet, vbLf)
            Return Join(strLine, vbLf)
        End Function

        ''' <summary>
        ''' Builds a new single-column table from the trimmed list on each call and overwrites the
        ''' whole file.
        ''' </summary>
        Private Sub SaveHistoryTable()
            Dim dsKeyWords As New DataSet

            ' 履歴をtableに
            KeepHistory()
            Dim dt As New DataTable
            dt.TableName = KEY_TABLE_NAME
            dt.Columns.Add(KEY_KEYWORDS, GetType(String))
            dt.AcceptChanges()

            For Each strKey As String In m_lstKeyWords
                dt.Rows.Add(strKey)
            Next

            ' Merging puts the table into the DataSet, so WriteXml writes it together with its
            ' schema.
            dsKeyWords.Merge(dt)

            ' xmlにして書き込む
            dsKeyWords.WriteXml(m_strXML, XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>
        ''' 履歴の保持数
        ''' </summary>
        Private Sub KeepHistory()
            ' 20件以上は削除
            For inti = m_lstKeyWords.Count - 1 To 19 Step -1
                ' Removes indexes from the end down to 19 and keeps indexes 0 to 18. For example,
                ' with 25 entries, indexes 24 to 19 are removed and 19 remain.
                m_lstKeyWords.RemoveAt(inti)
            Next
        End Sub

    End Class
#End Region

#Region "部分一致正規表現比較パラメータクラス"
    ''' <summary>
    ''' Partial-match settings. Each allowed length must lie between 1 and 10; any other value falls
    ''' back to 1.
    ''' </summary>
    Public Class PartialMatchPara
        Private Const DEFAULT_LENGTH As Integer = 1 '+-1
        Private Const MAX_LENGTH As Integer = 10 '+-10

        ''' <summary>
        ''' Stored as given and never checked against the two lengths.
        ''' </summary>
        Private m_blnReqUnmatchWordLength As Boolean
        ''' <summary>
        ''' 一致しない文字数を必須にするかどうか。文字数が未設定（0）の場合、この値はFalseであるべき
        ''' </summary>
        Public Property ReqUnmatchWordLength() As Boolean
            Get
                Return m_blnReqUnmatchWordLength
            End Get
            Set(ByVal value As Boolean)
                m_blnReqUnmatchWordLength = value
            End Set
        End Property

        Private m_intAllowUnmatchTopWordLength As Integer
        ''' <summary>
        ''' 一致しないとしてよい字数（頭）
        ''' </summary>
        Public Property AllowUnmatchTopWordLength() As Integer
            Get
                Return m_intAllowUnmatchTopWordLength
            End Get
            Set(ByVal value As Integer)
                m_intAllowUnmatchTopWordLength = CheckUnmatchWordLength(value)
            End Set
        End Property

        Private m_intAllowUnmatchEndWordLength As Integer
        ''' <summary>
        ''' 一致しないとしてよい字数（最後）
        ''' </summary>
        Public Property AllowUnmatchEndWordLength() As Integer
            Get
                Return m_intAllowUnmatchEndWordLength
            End Get
            Set(ByVal value As Integer)
                m_intAllowUnmatchEndWordLength = CheckUnmatchWordLength(value)
            End Set
        End Property

        ''' <summary>
        ''' 一致しないとしてよい字数のチェックと値の割当
        ''' </summary>
        Private Function CheckUnmatchWordLength(ByVal intLength As Integer) As Integer
            ' For example, 0 becomes 1, 11 becomes 1 and 5 stays 5.
            If intLength < DEFAULT_LENGTH OrElse intLength > MAX_LENGTH Then
                Return DEFAULT_LENGTH
            Else
                Return intLength
            End If
        End Function

        ''' <summary>
        ''' Assigns the fields directly but runs the same check as the property setters, so the
        ''' constructor and the setters clamp values in the same way.
        ''' </summary>
        Public Sub New(Optional ByVal blnReqUnmatchWordLength As Boolean = False, Optional ByVal intAllowUnmatchTopWordLength As Integer = DEFAULT_LENGTH, Optional ByVal intAllowUnmatchEndWordLength As Integer = DEFAULT_LENGTH)
            '指定があれば代入する
            m_blnReqUnmatchWordLength = blnReqUnmatchWordLength
            m_intAllowUnmatchTopWordLength = CheckUnmatchWordLength(intAllowUnmatchTopWordLength)
            m_intAllowUnmatchEndWordLength = CheckUnmatchWordLength(intAllowUnmatchEndWordLength)
        End Sub
    End Class
#End Region

#Region "表示用記号インターフェース"
    ''' <summary>
    ''' 表示用記号インターフェース
    ''' </summary>
    Public Interface ISignInfo
        ReadOnly Property AllowHiragana As Boolean
        ReadOnly Property HiraganaMaxLength As Integer
        ReadOnly Property HiraganaRepeat As Integer
        ReadOnly Property NameMaxLength As Integer
        ReadOnly Property AllowStartAlpha As Boolean
    End Interface
#End Region

#Region "見本追加時の見本検出時の優先順位決定のための追加開始文字種別"
    ''' <summary>
    ''' Any is 0, so it is the default when nothing is assigned.
    ''' </summary>
    Public Enum SIGN_SAMPLE_TARGET_FIRST_CHAR
        ''' <summary>
        '''指定なし
        ''' </summary>
        Any
        ''' <summary>
        ''' 数字のみ
        ''' </summary>
        NumberOnly
        ''' <summary>
        ''' アルファベット
        ''' </summary>
        UpperOnly
        ''' <summary>
        ''' 数字orアルファベット。通常はこれになるはず。
        ''' </summary>
        NumberOrUpper
        ''' <summary>
        ''' 小文字あるいは記号。precaution 「注意」の h taurma 「θ」
        ''' </summary>
        TestForLCase
    End Enum
#End Region

#Region "使用可能な文書ファイル拡張子名"
    ''' <summary>
    ''' None is 0, so it is the default when nothing is assigned.
    ''' </summary>
    Public Enum AVAILABLE_WORD_FILE_EXT
        ''' <summary>
        ''' 未指定
        ''' </summary>
        None
        ''' <summary>
        ''' doc
        ''' </summary>
        Doc
        ''' <summary>
        ''' docx
        ''' </summary>
        Docx
    End Enum
#End Region

#Region "検索タイプ"
    ''' <summary>
    ''' Values run from First = 0 to Exact = 3.
    ''' </summary>
    Public Enum THESAURUS_SEARCH_TYPE
        First
        Last
        Include
        Exact
    End Enum
#End Region

#Region "イメージ回転"
    ''' <summary>
    ''' Values 0 to 3 line up with IMAGE_ANGLE, but the two are separate types, so moving between
    ''' them needs an explicit conversion.
    ''' </summary>
    Public Enum IMAGE_ROTATION
        None
        Rotate90
        Rotate180
        Rotate270
    End Enum
#End Region

#Region "図・表・式等のタイプＥｎｕｍ"
    ''' <summary>
    ''' Figure takes 0 here, so Table is 1, while in TABLE_ETC Table is 0. Converting between the
    ''' two enums through their integer values shifts every member by one.
    ''' </summary>
    Public Enum IMAGE_TYPE
        ''' <summary>
        ''' 図
        ''' </summary>
        Figure
        ''' <summary>
        ''' 表
        ''' </summary>
        Table
        ''' <summary>
        ''' 化学式
        ''' </summary>
        Chem
        ''' <summary>
        ''' 数式
        ''' </summary>
        Math
        ''' <summary>
        ''' 近似式
        ''' </summary>
        Math2
        ''' <summary>
        ''' 本来の図でも表でもない図(未タグ付けとか、内容が図ではない場合等です)
        ''' </summary>
        Unknown
        ''' <summary>
        ''' OtherDoc is 6.
        ''' </summary>
        OtherDoc
    End Enum
#End Region

#Region "イメージ角度"
    Public Enum IMAGE_ANGLE
        Angle0
        Angle90
        Angle180
        Angle270
    End Enum
#End Region

End Class

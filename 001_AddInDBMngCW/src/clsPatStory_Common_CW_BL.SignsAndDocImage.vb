' Provides the data types used to sort reference signs, merge words that share a sign, tie signs
' to image areas and keywords, show sign names with colors, and keep a shrunk temporary copy of a
' document image with its rotation and margins. SignNumSortKey orders keys by their number pattern
' and falls back to comparing the original sign text when the patterns differ or are unknown.
' SignWord splits its sign into a leading integer and the remainder at construction, then collects
' the raw texts seen for that sign. FigureSignAreas and PatentDocSign are value holders whose Copy
' methods rebuild an instance through the constructor and setters, so normalization and
' default-color logic run again on the copy. PatentDocImage owns a temporary image file and an
' optional original image, releases both when disposed with disposing set, and offers shared
' helpers that combine angles and rotations and move rectangles to their rotated position.
Option Strict On
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' 表示基準符号のソートキーを表します。
    ''' </summary>
    Partial Public Class SignNumSortKey
        Implements IComparable

        ''' <summary>
        ''' 数値先行のソートか英数先行のソートかを表す列挙値です。
        ''' </summary>
        Public Enum NUM_PATTERN
            ''' <summary>
            ''' A key that is UnKnown never reaches the numeric comparison in CompareTo, whether the
            ''' other key is UnKnown or not: both cases fall back to comparing OriginalSign.
            ''' </summary>
            UnKnown
            ''' <summary>数値先行のソート</summary>
            NumFirst
            ''' <summary>英数先行のソート</summary>
            AlphaNum
        End Enum

        ''' <summary>
        ''' Compare the current object with the given object.
        ''' </summary>
        ''' <param name="obj">The object to compare with the current object.</param>
        ''' <returns>Integer that describes the transition.</returns>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' DirectCast throws InvalidCastException for any other type; a Nothing argument gives
            ' a Nothing skObj, and reading its NumPattern then throws NullReferenceException.
            Dim skObj As SignNumSortKey = DirectCast(obj, SignNumSortKey)

            ' パターン判別不能　もしくは パターン違い　なら 文字列比較結果返す
            If Me.NumPattern <> skObj.NumPattern OrElse (Me.NumPattern = skObj.NumPattern AndAlso Me.NumPattern = NUM_PATTERN.UnKnown) Then
                ' Keys with different patterns are ordered only by String.CompareTo on the full
                ' sign, which is culture-sensitive, so a NumFirst key and an AlphaNum key are
                ' never compared by their numbers.
                Return Me.OriginalSign.CompareTo(skObj.OriginalSign)
            End If
            ' res starts at 0, so a pattern value not handled below makes the two keys compare as
            ' equal.
            Dim res As Integer
            Select Case Me.NumPattern
                ' AlphaPart plays no role in this pattern: keys tie on NumPart and are then
                ' ordered by SubNumPart.
                Case NUM_PATTERN.NumFirst
                    ' 数値先行ソート
                    res = Me.NumPart.CompareTo(skObj.NumPart)
                    If res = 0 Then
                        res = Me.SubNumPart.CompareTo(skObj.SubNumPart)
                    End If
                ' This is a three-level key: AlphaPart decides first, then NumPart, and only when
                ' both tie does SubNumPart decide.
                Case NUM_PATTERN.AlphaNum
                    ' 英数ソート
                    res = Me.AlphaPart.CompareTo(skObj.AlphaPart)
                    If res = 0 Then
                        res = Me.NumPart.CompareTo(skObj.NumPart)
                        If res = 0 Then
                            res = Me.SubNumPart.CompareTo(skObj.SubNumPart)
                        End If
                    End If
            End Select

            ' A negative value puts this key before obj, a positive value puts it after, and 0
            ' means the keys are equal at every level the pattern checks.
            Return res
        End Function

    End Class
    ''' <summary>
    ''' 合体処理時に同じ符号で複数の単語が現れる場合にブレを吸収するために単語は最上階層のものを採用し出現回数を数えるようにした構造体
    ''' </summary>
    Public Class SignWord
        Private m_strWord As String = ""
        Private m_strSign As String = ""
        ''' <summary>
        ''' -1 marks "no leading number yet". The constructor depends on this sentinel, and after
        ''' construction the value is 0 for non-numeric signs, or else the parsed leading number.
        ''' </summary>
        Private m_intSignNo As Integer = -1
        Private m_strSignSub As String = ""
        ''' <summary>出現回数</summary>
        Private m_intCnt As Integer = 1

        ''' <summary>開始パターン</summary>
        Public Enum SIGN_TYPE
            ''' <summary>数字開始型</summary>
            StartNumber
            ''' <summary>非数字開始型</summary>
            StartNotNum
        End Enum
        ''' <summary>
        ''' The constructor always sets this; StartNumber is used only when the leading digits
        ''' parsed as an Integer.
        ''' </summary>
        Private m_sType As SIGN_TYPE

        ''' <summary>処理されるままに保存する単語</summary>
        Private m_lstOriginalText As New List(Of String)
        ''' <summary>処理されるままに保存する単語の上の階層の単語</summary>
        Private m_lstOriginalWord As New List(Of String)
        ''' <summary>処理されるままに保存する符号</summary>
        Private m_lstOriginalSign As New List(Of String)

        ''' <summary>
        ''' 初期化。符号から開始パターンなどを作成
        ''' </summary>
        ''' <param name="strWord">最も上の階層の単語</param>
        ''' <param name="strSign">符号</param>
        Public Sub New(ByVal strWord As String, strSign As String)
            ' Both values are trimmed, so Sign and Word never carry outer whitespace, and the
            ' regex below sees the trimmed sign.
            m_strWord = Trim(strWord)
            m_strSign = Trim(strSign)

            ' 符号の開始パターンを作成
            Dim m As Match = Regex.Match("" + m_strSign, "^(\d+)(.*)$")
            If m.Success Then
                Dim strNum As String = "" + m.Groups(1).Value
                ' The regex \d also matches non-ASCII decimal digits, so the captured digits go
                ' through clsUtil_CW.ConvNarrowChar before parsing. A digit run too long for
                ' Integer fails TryParse and is handled like a sign with no leading number.
                If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strNum), m_intSignNo) Then
                    m_strSignSub = "" + m.Groups(2).Value
                    m_sType = SIGN_TYPE.StartNumber
                Else
                    ' TryParse leaves 0 in the field on failure. Resetting it to -1 routes the
                    ' sign to the StartNotNum branch below.
                    m_intSignNo = -1
                End If
            End If
            ' Handles both a sign with no leading digits and digits that would not parse. The
            ' whole sign becomes SignSub with SignNo 0, so "a12" gives SignNo 0, SignSub "a12" and
            ' StartNotNum.
            If m_intSignNo < 0 Then
                m_intSignNo = 0
                m_strSignSub = m_strSign
                m_sType = SIGN_TYPE.StartNotNum
            End If
        End Sub

        ''' <summary>最も上の階層の単語</summary>
        Public ReadOnly Property Word As String
            Get
                Return m_strWord
            End Get
        End Property

        ''' <summary>符号</summary>
        Public ReadOnly Property Sign As String
            Get
                Return m_strSign
            End Get
        End Property

        ''' <summary>符号の先頭が数字の場合の数字</summary>
        Public ReadOnly Property SignNo As Integer
            Get
                Return m_intSignNo
            End Get
        End Property

        ''' <summary>符号の先頭が数字の場合の数字を除いた符号</summary>
        Public ReadOnly Property SignSub As String
            Get
                Return m_strSignSub
            End Get
        End Property

        ''' <summary>開始パターン</summary>
        Public ReadOnly Property Type As SIGN_TYPE
            Get
                Return m_sType
            End Get
        End Property

        ''' <summary>出現回数</summary>
        Public Property Count As Integer
            Get
                ' Starts at 1, so a fresh instance already counts its own occurrence. Only this
                ' setter changes the count.
                Return m_intCnt
            End Get
            Set(value As Integer)
                m_intCnt = value
            End Set
        End Property

        ''' <summary>処理されるままに保存する単語</summary>
        Public ReadOnly Property OriginalTextList As List(Of String)
            Get
                Return m_lstOriginalText
            End Get
        End Property

        ''' <summary>処理されるままに保存する単語の上の階層の単語</summary>
        Public ReadOnly Property OriginalWordList As List(Of String)
            Get
                Return m_lstOriginalWord
            End Get
        End Property

        ''' <summary>処理されるままに保存する符号</summary>
        Public ReadOnly Property OriginalSignList As List(Of String)
            Get
                Return m_lstOriginalSign
            End Get
        End Property

        ''' <summary>
        ''' 処理されるままの状態で保存する
        ''' </summary>
        ''' <param name="strWord">処理されるままの状態の上の階層の単語</param>
        ''' <param name="strOriginalWord">処理されるままの状態の単語</param>
        ''' <param name="strOriginalSign">処理されるままの状態の符号</param>
        Public Sub AddOriginalText(ByVal strWord As String, ByVal strOriginalWord As String, ByVal strOriginalSign As String)
            ' Each of the three lists removes duplicates on its own, using ordinal string
            ' equality. Their entries are therefore not index-aligned: item n of one list need not
            ' come from the same call as item n of another.
            If Not m_lstOriginalWord.Contains(strWord) Then
                m_lstOriginalWord.Add(strWord)
            End If
            If Not m_lstOriginalSign.Contains(strOriginalSign) Then
                m_lstOriginalSign.Add(strOriginalSign)
            End If
            If Not m_lstOriginalText.Contains(strOriginalWord) Then
                m_lstOriginalText.Add(strOriginalWord)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' 基準符号に関連付けられる画像エリア情報などを保持する
    ''' </summary>
    Public Class FigureSignAreas
        ''' <summary>基準符号</summary>
        Private m_strSign As String
        ''' <summary>指数</summary>
        Private m_strExponent As String = ""
        ''' <summary>この文字列を使って計算する</summary>
        Private m_strKeyWord As String = ""
        ''' <summary>これらは対象外</summary>
        Private m_strExceptWord As String = ""
        ''' <summary>基準符号が表のセル内に配置されているか</summary>
        Private m_blnSameParaOnCol As Boolean = False
        ''' <summary>符号が表の行内に配置されているか（他のセルに影響範囲が及ぶか）</summary>
        Private m_blnSameParaOnRow As Boolean = False
        ''' <summary>
        ''' 単位（構造上、現状は明細段階でしか利用されていない。基本段階は従来通り。
        ''' ただし、構造上、基準符号と単位の紐付けの管理等は行っているので、明細段階での表示のみでチェックは行っていない。
        ''' また、単位のみで表示することは無い。基準符号と指数がある場合にのみ表示される。）
        ''' </summary>
        Private m_strUnit As String = ""
        ''' <summary>塗りつぶしテーブルのページ</summary>
        Private m_intTargetIndex As Integer = 1

        ''' <summary>
        ''' 抽出範囲（主に範囲外情報）
        ''' </summary>
        Private m_sta As RANGE_STATUS = RANGE_STATUS.NoRange
        ''' <summary>抽出範囲の状態</summary>
        Public Enum RANGE_STATUS
            ''' <summary>抽出範囲無し</summary>
            NoRange
            ''' <summary>抽出範囲内</summary>
            WithIn
            ''' <summary>抽出範囲外</summary>
            WithOut
        End Enum
        ''' <summary>符号エリア</summary>
        Private m_lstSignArea As New List(Of Rectangle)
        ''' <summary>
        ''' 基準符号のキーワードの区切り文字。
        ''' </summary>
        ''' <remarks>
        ''' スペース１つ＝半角スペース
        ''' </remarks>
        Public Const KEYWORD_SEPARATOR As String = " "

        ''' <summary>
        ''' 初期化。符号の範囲を指定必須
        ''' </summary>
        ''' <param name="strSign">基準符号</param>
        ''' <param name="arecSignArea">基準符号のエリア</param>
        Public Sub New(ByVal strSign As String, ByVal ParamArray arecSignArea() As Rectangle)
            ' ParamArray accepts any number of rectangles, including none. The Rectangle values
            ' are copied into the list, so later changes to the caller's array do not reach this
            ' object.
            m_strSign = Trim(strSign)
            m_lstSignArea.AddRange(arecSignArea)
        End Sub

        ''' <summary>符号</summary>
        Public Property Sign As String
            Get
                Return m_strSign
            End Get
            Set(value As String)
                ' Trims the value just as the constructor does, so EqualSign compares against a
                ' trimmed sign.
                m_strSign = Trim(value)
            End Set
        End Property

        ''' <summary>指数</summary>
        Public Property Exponent As String
            Get
                Return m_strExponent
            End Get
            Set(value As String)
                ' Stored as given. Any non-empty value makes NumberWithExponent append the
                ' power-of-ten suffix.
                m_strExponent = value
            End Set
        End Property

        ''' <summary>
        ''' キーワード
        ''' </summary>
        ''' <remarks>
        ''' set時に前後の空白を除き、連続する空白はスペース１つに置換されます。
        ''' </remarks>
        Public Property KeyWord As String
            Get
                ' Always holds a string with single-space separators, because the setter
                ' normalizes every value it receives.
                Return m_strKeyWord
            End Get
            Set(value As String)
                ' 外側trim
                m_strKeyWord = clsUtil_CW.TrimMultiLine(value)
                ' 空白連続はスペース1つへ
                m_strKeyWord = Regex.Replace("" + m_strKeyWord, "\s+", KEYWORD_SEPARATOR)
            End Set
        End Property

        ''' <summary>キーワードを配列で返す</summary>
        Public ReadOnly Property KeyWords As String()
            Get
                ' Split on an empty keyword returns one empty element rather than an empty array.
                ' Callers looping over KeyWords therefore see one blank entry when no keyword is
                ' set.
                Return Split(m_strKeyWord, KEYWORD_SEPARATOR)
            End Get
        End Property

        ''' <summary>
        ''' 除外キーワード。Setterの内容は KeyWordと同じ
        ''' </summary>
        Public Property ExceptWord As String
            Get
                ' Normalized the same way as KeyWord, so ExceptWords splits cleanly on single
                ' spaces.
                Return m_strExceptWord
            End Get
            Set(value As String)
                ' 外側trim
                m_strExceptWord = clsUtil_CW.TrimMultiLine(value)
                ' 空白連続はスペース1つへ
                m_strExceptWord = Regex.Replace("" + m_strExceptWord, "\s+", KEYWORD_SEPARATOR)
            End Set
        End Property

        ''' <summary>除外キーワードを配列で返す</summary>
        Public ReadOnly Property ExceptWords As String()
            Get
                ' Like KeyWords, this gives a single empty element when no exclusion word is set.
                Return Split(m_strExceptWord, KEYWORD_SEPARATOR)
            End Get
        End Property

        ''' <summary>単位</summary>
        Public Property Unit As String
            Get
                Return m_strUnit
            End Get
            Set(value As String)
                m_strUnit = value
            End Set
        End Property

        ''' <summary>抽出範囲</summary>
        Public Property RangeStatus() As RANGE_STATUS
            Get
                ' The getter overwrites the stored status, and the reset stays in place. For
                ' example, setting WithIn, reading while KeyWord is empty, then setting KeyWord to
                ' "x" still reads NoRange until RangeStatus is assigned again.
                If m_strKeyWord = "" Then
                    m_sta = RANGE_STATUS.NoRange
                End If
                Return m_sta
            End Get
            Set(value As RANGE_STATUS)
                m_sta = value
            End Set
        End Property

        ''' <summary>指数付きの符号</summary>
        Public ReadOnly Property NumberWithExponent As String
            Get
                Dim strWork As String = m_strSign
                If m_strExponent <> "" Then
                    ' For sign "5" with exponent "3", the result is "5×１０<sup>3" followed by
                    ' TAG_SUP_END. An empty exponent returns the bare sign.
                    strWork += "×１０<sup>" + m_strExponent + TAG_SUP_END
                End If
                Return strWork
            End Get
        End Property

        ''' <summary>指数付きの符号＋単位</summary>
        Public ReadOnly Property NumUnit As String
            Get
                Dim strWork As String = NumberWithExponent
                ' The unit is bracketed and appended whenever it is non-empty, whether or not
                ' Exponent is set. For example, sign "5" with unit "mm" gives "5[mm]".
                Select Case Unit
                    Case ""
                    Case Else
                        strWork += "[" + Unit + "]"
                End Select
                Return strWork
            End Get
        End Property

        ''' <summary>符号の定義場所と塗りつぶしセルの定義場所が一致する場合True</summary>
        Public Property SameParaOnCol() As Boolean
            Get
                ' Only stored here; no logic in this class reads it.
                Return m_blnSameParaOnCol
            End Get
            Set(value As Boolean)
                m_blnSameParaOnCol = value
            End Set
        End Property

        ''' <summary>符号が表の行内に配置されているか（他のセルに影響範囲が及ぶか）</summary>
        Public Property SameParaOnRow() As Boolean
            Get
                Return m_blnSameParaOnRow
            End Get
            Set(value As Boolean)
                m_blnSameParaOnRow = value
            End Set
        End Property

        ''' <summary>
        ''' 塗りつぶしテーブルのページ　ページ単位で取り出す場合に指定、ページでの位置を指定する
        ''' </summary>
        Public Property TargetIndex As Integer
            Get
                ' Defaults to 1. The value is copied by Copy but not checked here.
                Return m_intTargetIndex
            End Get
            Set(value As Integer)
                m_intTargetIndex = value
            End Set
        End Property

        ''' <summary>符号エリア</summary>
        Public ReadOnly Property SignAreaList As List(Of Rectangle)
            Get
                ' Returns the live list, so changes made through this property alter this object's
                ' areas directly.
                Return m_lstSignArea
            End Get
        End Property

        ''' <summary>
        ''' 深いコピーしたオブジェクトを返す
        ''' </summary>
        Public Function Copy() As FigureSignAreas
            ' Building through the constructor re-trims the sign and copies the rectangles into a
            ' new list. The KeyWord and ExceptWord setters normalize the stored text again, which
            ' leaves already-normalized text unchanged.
            Dim oSignAreas As New FigureSignAreas(m_strSign, m_lstSignArea.ToArray())
            oSignAreas.Exponent = m_strExponent
            ' Copies the stored field rather than the RangeStatus getter, so the copy gets the raw
            ' status even when KeyWord is empty. The copy's own getter will reset it on first
            ' read.
            oSignAreas.RangeStatus = m_sta
            oSignAreas.Unit = m_strUnit
            oSignAreas.KeyWord = m_strKeyWord
            oSignAreas.ExceptWord = m_strExceptWord
            oSignAreas.SameParaOnCol = m_blnSameParaOnCol
            oSignAreas.SameParaOnRow = m_blnSameParaOnRow
            oSignAreas.TargetIndex = m_intTargetIndex
            Return oSignAreas
        End Function

        ''' <summary>
        ''' 基準符号が一致している
        ''' </summary>
        ''' <param name="strSign"></param>
        Public Function EqualSign(ByVal strSign As String) As Boolean
            ' The argument is not trimmed, so " 5" does not match a stored "5".
            Return strSign = m_strSign
        End Function
    End Class

    ''' <summary>
    ''' 全単語ソートなど使用のための基準符号に紐付く名称を表します。
    ''' </summary>
    Public Class PatentDocSign
        ''' <summary>名称本文の最大許容幅</summary>
        Public Const NAME_MAX_WIDTH As Integer = 250
        ''' <summary>基準符号と名称の間隔</summary>
        Public Const SIGN_NAME_GAP As Integer = 2

        ''' <summary>
        ''' Shown by Text in place of an empty name.
        ''' </summary>
        Private Const NO_NAME As String = "？"
        ''' <summary>符号が記された図の番号</summary>
        Public Property FigIndex As Integer
        ''' <summary>基準符号。ただし、漢数字系は漢字にしてある</summary>
        Private m_strSign As String
        ''' <summary>名称。ただし内容は半角全角小文字が全角大文字に変換されている。</summary>
        Private m_strName As String
        ''' <summary>独自色が振られているか</summary>
        Private m_blnUsedColor As Boolean = False
        ''' <summary>基準符号文字色</summary>
        Private m_clrForeColor As Color
        ''' <summary>背景色</summary>
        Private m_clrBackColor As Color
        ''' <summary>
        ''' 警告表示
        ''' </summary>
        Private m_blnWarn As Boolean = False
        ''' <summary>背景色デフォルトに対し、背景色を透過色とした場合はtrue</summary>
        Private Shared m_blnUseTransBackColor As Boolean = False

        ''' <summary>文字色　背景色非透過時</summary>
        Public Shared ReadOnly DEFAULT_FORE_COLOR_NO_TRANS As Color = Color.Black
        ''' <summary>背景色　非透過時</summary>
        Public Shared ReadOnly DEFAULT_BACK_COLOR_NO_TRANS As Color = Color.LemonChiffon
        ''' <summary>背景色　警告色</summary>
        Public Shared ReadOnly DEFAULT_BACK_COLOR_WARN As Color = Color.FromArgb(CInt(Byte.MaxValue), CInt(Byte.MaxValue), CInt(64))
        ''' <summary>文字色　背景色透過時</summary>
        Public Shared ReadOnly DEFAULT_FORE_COLOR_TRANS As Color = Color.DarkRed
        ''' <summary>背景色　透過時</summary>
        Private Shared ReadOnly DEFAULT_BACK_COLOR_TRANS As Color = Color.Transparent
        ''' <summary>フォントカラー変更時</summary>
        Public Event ForeColorChanged(sender As Object, e As System.EventArgs)
        ''' <summary>背景色が変化した場合</summary>
        Public Event BackColorChanged(sender As Object, e As System.EventArgs)
        ''' <summary>基準符号が変化した場合</summary>
        Public Event SignChanged(sender As Object, e As System.EventArgs)
        ''' <summary>名称が変化した場合</summary>
        Public Event NameChanged(sender As Object, e As System.EventArgs)
        ''' <summary>
        ''' 初期化。符号は必須
        ''' </summary>
        ''' <param name="strSign">基準符号</param>
        ''' <param name="strName">名称</param>
        Public Sub New(ByVal strSign As String, Optional ByVal strName As String = "")
            ' Only the constructor trims the sign; the Sign setter stores its value unchanged.
            m_strSign = Trim(strSign)
            m_strName = strName
            ' Default colors are fixed here from the shared UseTransBackColor flag and the name at
            ' construction time. For example, an empty name gives the warning back color. A later
            ' change to the shared flag or to Name does not recolor an existing instance until
            ' SetDefaultColor runs.
            m_clrForeColor = Me.DefaultForeColor
            m_clrBackColor = Me.DefaultBackColor
        End Sub

        ''' <summary>背景色デフォルトに対し、背景色を透過色とした場合はtrue</summary>
        Public Shared Property UseTransBackColor() As Boolean
            Get
                Return m_blnUseTransBackColor
            End Get
            Set(value As Boolean)
                m_blnUseTransBackColor = value
            End Set
        End Property

        ''' <summary>基準符号。ただし、内容は漢数字系は漢字にしてある</summary>
        Public Property Sign As String
            Get
                Return m_strSign
            End Get
            Set(ByVal value As String)
                ' VB string inequality treats Nothing and "" as equal, so replacing "" with
                ' Nothing raises no SignChanged event.
                Dim blnChange As Boolean = (m_strSign <> value)
                m_strSign = value
                If blnChange Then
                    RaiseEvent SignChanged(Me, New System.EventArgs)
                End If
            End Set
        End Property

        ''' <summary>名称。ただし内容は半角全角小文字が全角大文字に変換されている。</summary>
        Public Property Name As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                ' The event fires only when the value really changes. Changing the name does not
                ' refresh the colors, even though DefaultBackColor depends on whether the name is
                ' empty.
                Dim blnChange As Boolean = (m_strName <> value)
                m_strName = value
                If blnChange Then
                    RaiseEvent NameChanged(Me, New System.EventArgs)
                End If
            End Set
        End Property

        ''' <summary>画面上等に表示するための文字列</summary>
        Public ReadOnly Property Text As String
            Get
                ' An empty name shows as NO_NAME. Name itself still returns the empty string.
                If m_strName = "" Then Return NO_NAME
                Return m_strName
            End Get
        End Property

        ''' <summary>独自色が振られているか</summary>
        Public Property UsedColor() As Boolean
            Get
                Return m_blnUsedColor
            End Get
            Set(value As Boolean)
                m_blnUsedColor = value
            End Set
        End Property

        ''' <summary>背景色</summary>
        Public Property BackColor As Color
            Get
                Return m_clrBackColor
            End Get
            Set(value As Color)
                ' Color equality compares both the ARGB value and the name or known-color
                ' identity, so the event can fire even when the visible color stays the same.
                Dim blnChange As Boolean = (m_clrBackColor <> value)
                m_clrBackColor = value
                If blnChange Then
                    RaiseEvent BackColorChanged(Me, New System.EventArgs())
                End If
            End Set
        End Property

        ''' <summary>文字色</summary>
        Public Property ForeColor As Color
            Get
                Return m_clrForeColor
            End Get
            Set(value As Color)
                Dim blnChange As Boolean = (m_clrForeColor <> value)
                m_clrForeColor = value
                If blnChange Then
                    RaiseEvent ForeColorChanged(Me, New System.EventArgs())
                End If
            End Set
        End Property

        ''' <summary>デフォルトの色を使用しているかどうか</summary>
        Public ReadOnly Property IsDefaultColor As Boolean
            Get
                ' Returns True only when no custom color is flagged and the back color is one of
                ' the three defaults. ForeColor is not checked.
                If m_blnUsedColor Then Return False
                If Not m_clrBackColor = DEFAULT_BACK_COLOR_TRANS AndAlso Not m_clrBackColor = DEFAULT_BACK_COLOR_NO_TRANS AndAlso Not m_clrBackColor = DEFAULT_BACK_COLOR_WARN Then Return False
                Return True
            End Get
        End Property

        ''' <summary>デフォルトの背景色</summary>
        Public ReadOnly Property DefaultBackColor() As Color
            Get
                ' The warning color wins over the transparency setting. Both an explicit warning
                ' and an empty name select it.
                If m_blnWarn OrElse m_strName = "" Then Return DEFAULT_BACK_COLOR_WARN
                If m_blnUseTransBackColor Then Return DEFAULT_BACK_COLOR_TRANS
                Return DEFAULT_BACK_COLOR_NO_TRANS
            End Get
        End Property

        ''' <summary>デフォルトの文字色</summary>
        Public ReadOnly Property DefaultForeColor As Color
            Get
                ' The transparent-mode fore color is held back only by the warning flag, not by an
                ' empty name. With UseTransBackColor True, an empty name and no warning, the
                ' result is DarkRed text on the warning back color.
                If m_blnUseTransBackColor AndAlso Not m_blnWarn Then Return DEFAULT_FORE_COLOR_TRANS
                Return DEFAULT_FORE_COLOR_NO_TRANS
            End Get
        End Property

        ''' <summary>基準符号に重複があってクリップボードに残したもののエラー表示を行う場合True　基本、バインドの制御のために使用</summary>
        Public Property Warning As Boolean
            Get
                Return m_blnWarn
            End Get
            Set(value As Boolean)
                ' The flag is stored before IsDefaultColor is checked, so SetDefaultColor picks
                ' colors that already reflect the new warning state. Colors a user has chosen are
                ' left alone.
                m_blnWarn = value
                If IsDefaultColor Then
                    SetDefaultColor()
                End If
            End Set
        End Property

        ''' <summary>
        ''' 文字列を描画する場合のサイズを取得する。
        ''' </summary>
        ''' <param name="strText">文字列</param>
        ''' <param name="fnt">フォント</param>
        ''' <param name="intMaxWidth">指定しない場合、１０００ピクセルで取得</param>
        Public Shared Function GetTextSize(strText As String, _
                                           fnt As Font, _
                                           Optional ByVal intMaxWidth As Integer = 0 _
                                           ) As Size
            ' A width of 0 means 1000 pixels. The height limit is always 1000, and WordBreak wraps
            ' text at the given width, so the returned height grows with the number of wrapped
            ' lines.
            If intMaxWidth = 0 Then intMaxWidth = 1000
            Return TextRenderer.MeasureText(strText, fnt, New Size(intMaxWidth, 1000), TextFormatFlags.WordBreak)
        End Function

        ''' <summary>
        ''' 色を初期状態にする
        ''' </summary>
        Public Sub SetDefaultColor()
            ' Sets the colors through the properties so ForeColorChanged and BackColorChanged
            ' fire, but only for values that actually change.
            m_blnUsedColor = False
            Me.ForeColor = Me.DefaultForeColor
            Me.BackColor = Me.DefaultBackColor
        End Sub

        ''' <summary>
        ''' 深いコピーをして返す
        ''' </summary>
        Public Function Copy() As PatentDocSign
            ' The constructor gives the copy default colors based on the current shared flag.
            ' Those defaults are overwritten next, and FigIndex is not copied.
            Dim oPatentDocSign As New PatentDocSign(Me.Sign, Me.Name)
            oPatentDocSign.UsedColor = Me.UsedColor
            oPatentDocSign.BackColor = Me.BackColor
            oPatentDocSign.ForeColor = Me.ForeColor
            ' Warning is assigned last. When the copied colors count as default, its setter
            ' recomputes them, so the copy can differ from the source if UseTransBackColor has
            ' changed since the source was colored.
            oPatentDocSign.Warning = Me.Warning
            Return oPatentDocSign
        End Function
    End Class

    ''' <summary>
    ''' 特許に含まれる資料のイメージファイル情報を表します。
    ''' </summary>
    Partial Public Class PatentDocImage
        Implements IDisposable

        Private Const DEFAULT_TIP_FONT_NAME As String = "SimSun-ExtB"

        Private m_imgType As IMAGE_TYPE
        ''' <summary>テンポラリファイル</summary>
        Private m_tmpImage As clsUtil_CW.TempFile
        Private m_strImageNo As String
        Private m_strFileID As String
        Private m_sizImage As Size
        ''' <summary>
        ''' Starts empty and is exposed as a live list through FigureSignInfoList.
        ''' </summary>
        Private m_lstFigureSignInfo As New List(Of FigureSignInfo)
        ''' <summary>文書画像から符号情報のある画像への縮小率</summary>
        Private m_dblDocShrinkRatio As Double = 1.0
        ''' <summary>画像の角度</summary>
        Private m_ang As IMAGE_ANGLE = IMAGE_ANGLE.Angle0
        ''' <summary>ローカルファイル保存時の拡張子</summary>
        Private m_strExt As String
        ''' <summary>
        ''' Owned by this instance: Dispose releases it together with the temporary file.
        ''' </summary>
        Private m_imgOrg As PatentDocImage = Nothing
        Private m_intTopMargin As Integer = 0
        Private m_intBottomMargin As Integer = 0
        Private m_intLeftMargin As Integer = 0
        Private m_intRightMargin As Integer = 0

        ''' <summary>符号のフォントサイズ</summary>
        Private m_intTipFontSize As Integer = 8
        ''' <summary>符号のフォント名</summary>
        Private m_strTipFontName As String = DEFAULT_TIP_FONT_NAME

        ''' <summary>Disposeを既に呼んだ場合、True</summary>
        Private m_blnDisposed As Boolean = False

        ''' <summary>符号を配置する場合に開始する領域</summary>
        Private m_reg As TIP_SORT_REGION = TIP_SORT_REGION.None

        ''' <summary>
        ''' Loads the file, saves a shrunk copy into a new temporary file, and then initializes from
        ''' that file. The source file is not changed.
        ''' </summary>
        Public Sub New(imgType As IMAGE_TYPE, _
                          strImageNo As String, _
                          strFileID As String, _
                          strFile As String _
                          )
            Dim tmpFile As New clsUtil_CW.TempFile("", False)
            ' The outer Try exists only so that the temporary file is disposed if anything fails
            ' before SetInit takes it over.
            Try

            Dim imgOriginal As New Bitmap(strFile)
            Try
                ' ShrinkImage is called with 0, 0, and its result is a separate bitmap that is
                ' disposed below.
                Dim imgWork As Bitmap = clsPatStory_Common_CW_BL.ShrinkImage(imgOriginal, 0, 0)
                Try
                    ' GIF, JPEG and PNG keep both their format and their extension. Any other
                    ' source format, such as BMP or TIFF, is saved as GIF with the GIF extension,
                    ' so the extension always matches the bytes written.
                    Dim format As Imaging.ImageFormat = imgOriginal.RawFormat
                    If format.Equals(Imaging.ImageFormat.Gif) Then
                        Me.m_strExt = IMAGE_FILE_EXT_GIF
                    ElseIf format.Equals(Imaging.ImageFormat.Jpeg) Then
                        Me.m_strExt = IMAGE_FILE_EXT_JPG
                    ElseIf format.Equals(Imaging.ImageFormat.Png) Then
                        Me.m_strExt = IMAGE_FILE_EXT_PNG
                    Else
                        format = Imaging.ImageFormat.Gif
                        Me.m_strExt = IMAGE_FILE_EXT_GIF
                    End If
                    ' Writes to the path held by the temporary file. If this fails, the Finally
                    ' blocks dispose both bitmaps before the outer Catch removes the temporary
                    ' file.
                    imgWork.Save(tmpFile.FileName, format)
                Finally
                    If imgWork IsNot Nothing Then
                        imgWork.Dispose()
                    End If
                End Try
            Finally
                If imgOriginal IsNot Nothing Then
                    imgOriginal.Dispose()
                End If
            End Try
            Catch
                ' A bare Catch covers every exception. Throw rethrows it with its stack trace
                ' intact after the temporary file is released.
                tmpFile.Dispose()
                Throw
            End Try

            Me.m_strFileID = strFileID
            ' Runs only after the image was written, and passes ownership of the temporary file to
            ' this object.
            SetInit(imgType, strImageNo, tmpFile, False)
        End Sub

        Public Sub New(imgType As IMAGE_TYPE, _
                          strImageNo As String, _
                          tmpFile As clsUtil_CW.TempFile, _
                          strLocalFileName As String,
                          Optional blnForConvertOnly As Boolean = False _
                          )

            ' Path.GetExtension keeps the dot. For "abc.png", m_strExt is ".png" and FileID is
            ' "abc", so LocalFileName rebuilds "abc.png".
            m_strExt = System.IO.Path.GetExtension(strLocalFileName)
            m_strFileID = System.IO.Path.GetFileNameWithoutExtension(strLocalFileName)
            SetInit(imgType, strImageNo, tmpFile, blnForConvertOnly)
        End Sub

        ''' <summary>画像の種類</summary>
        Public ReadOnly Property ImageType As IMAGE_TYPE
            Get
                Return m_imgType
            End Get
        End Property

        ''' <summary>特許情報入力の図番号</summary>
        Public ReadOnly Property ImageNo As String
            Get
                Return m_strImageNo
            End Get
        End Property

        ''' <summary>
        ''' 縮小後のテンポラリファイル
        ''' </summary>
        Public ReadOnly Property TempFile() As clsUtil_CW.TempFile
            Get
                Return m_tmpImage
            End Get
        End Property
        ''' <summary>縮小後の画像の元情報なしサイズ</summary>
        Public ReadOnly Property ImageSize() As Size
            Get
                Return m_sizImage
            End Get
        End Property

        ''' <summary>角度に従った場合の縮小後の画像サイズ</summary>
        Public ReadOnly Property ImageSizeByAngle() As Size
            Get
                Select Case m_ang
                    Case IMAGE_ANGLE.Angle270, IMAGE_ANGLE.Angle90
                        ' For 90 and 270 degrees, width and height swap. For example, 800x600 at
                        ' Angle90 reports 600x800.
                        Return New Size(m_sizImage.Height, m_sizImage.Width)
                    Case Else
                        Return m_sizImage
                End Select
            End Get
        End Property

        ''' <summary>この画像に特異的な符号情報</summary>
        Public ReadOnly Property FigureSignInfoList() As List(Of FigureSignInfo)
            Get
                Return m_lstFigureSignInfo
            End Get
        End Property

        ''' <summary>文書画像から符号情報のある画像への縮小率</summary>
        Public ReadOnly Property DocShrinkRatio() As Double
            Get
                Return m_dblDocShrinkRatio
            End Get
        End Property
        ''' <summary>画像の角度</summary>
        Public Property Angle() As IMAGE_ANGLE
            Get
                Return m_ang
            End Get
            Set(ByVal value As IMAGE_ANGLE)
                m_ang = value
            End Set
        End Property
        ''' <summary>ファイル名ID</summary>
        Public Property FileID As String
            Get
                Return m_strFileID
            End Get
            Set(value As String)
                Me.m_strFileID = value
            End Set
        End Property
        ''' <summary>ローカルファイル保存時のファイル名</summary>
        Public ReadOnly Property LocalFileName As String
            Get
                ' Plain concatenation. A changed FileID keeps the extension that was fixed at
                ' construction.
                Return m_strFileID + m_strExt
            End Get

        End Property

        ''' <summary>オリジナルの状態。符号情報を移すために保持</summary>
        Public Property OriginalImage() As PatentDocImage
            Get
                Return Me.m_imgOrg
            End Get
            Set(value As PatentDocImage)
                Me.m_imgOrg = value
            End Set
        End Property
        ''' <summary>上のマージン</summary>
        Public Property TopMargin() As Integer
            Get
                Return m_intTopMargin
            End Get
            Set(value As Integer)
                m_intTopMargin = value
            End Set
        End Property
        ''' <summary>下のマージン</summary>
        Public Property BottomMargin() As Integer
            Get
                Return m_intBottomMargin
            End Get
            Set(value As Integer)
                m_intBottomMargin = value
            End Set
        End Property
        ''' <summary>左のマージン</summary>
        Public Property LeftMargin() As Integer
            Get
                Return m_intLeftMargin
            End Get
            Set(value As Integer)
                m_intLeftMargin = value
            End Set
        End Property
        ''' <summary>右のマージン</summary>
        Public Property RightMargin() As Integer
            Get
                Return m_intRightMargin
            End Get
            Set(value As Integer)
                m_intRightMargin = value
            End Set
        End Property
        ''' <summary>符号のフォントサイズ pt</summary>
        Public Property TipFontSize As Integer
            Get
                Return m_intTipFontSize
            End Get
            Set(value As Integer)
                ' The event is raised only on a real change, so setting the same size again does
                ' not trigger redraw handlers.
                If m_intTipFontSize <> value Then
                    m_intTipFontSize = value
                    RaiseEvent TipFontSizeChanged(Me, New System.EventArgs())
                End If
            End Set
        End Property
        ''' <summary>符号のフォント名</summary>
        Public Property TipFontName As String
            Get
                Return m_strTipFontName
            End Get
            Set(value As String)
                If m_strTipFontName <> value Then
                    m_strTipFontName = value
                    ' A font name change raises the same TipFontSizeChanged event as a size
                    ' change, so one handler covers both.
                    RaiseEvent TipFontSizeChanged(Me, New System.EventArgs())
                End If
            End Set
        End Property
        Public Event TipFontSizeChanged As TipFontSizeChangedEventHandler

        ''' <summary>
        ''' 符号を配置する場合にどの領域から始めるのかの指定
        ''' </summary>
        Public Property SortMode() As TIP_SORT_REGION
            Get
                Return m_reg
            End Get
            Set(value As TIP_SORT_REGION)
                m_reg = value
            End Set
        End Property

        ''' <summary>
        ''' 破棄処理
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The flag makes repeated calls no-ops. A call with disposing False still sets the
            ' flag without releasing anything, so those resources are never released by a later
            ' call.
            If Not Me.m_blnDisposed Then
                If disposing Then
                    'マネージリソースを解放する
                    If m_tmpImage IsNot Nothing Then
                        m_tmpImage.Dispose()
                    End If

                    ' The original image is disposed through its own guard. Giving one instance to
                    ' several images as OriginalImage disposes it when the first of them is
                    ' disposed.
                    If m_imgOrg IsNot Nothing Then
                        m_imgOrg.Dispose()
                    End If
                End If
                Me.m_blnDisposed = True
            End If
        End Sub
        ''' <summary>現在の角度に所定の角度の回転を加えた新たな角度を返す</summary>
        ''' <param name="ang">元の角度</param>
        ''' <param name="rot">所定の回転</param>
        Public Shared Function GetNewAngle(ByVal ang As IMAGE_ANGLE, _
                                            rot As IMAGE_ROTATION _
                                            ) As IMAGE_ANGLE
            ' Mod 4 wraps the sum of the two underlying integer values onto the four angles. For
            ' example, 3 plus 2 gives 1.
            Return CType(((CType(ang, Integer) + CType(rot, Integer)) Mod 4), IMAGE_ANGLE)
        End Function
        ''' <summary>角度に対応する回転量を返す</summary>
        ''' <param name="ang">角度</param>
        Public Shared Function AngleToRotationFrom0(ByVal ang As IMAGE_ANGLE _
                                                      ) As IMAGE_ROTATION
            ' Angle0, and any value outside the three listed cases, maps to IMAGE_ROTATION.None.
            Select Case ang
                Case IMAGE_ANGLE.Angle90
                    Return IMAGE_ROTATION.Rotate90
                Case IMAGE_ANGLE.Angle180
                    Return IMAGE_ROTATION.Rotate180
                Case IMAGE_ANGLE.Angle270
                    Return IMAGE_ROTATION.Rotate270
            End Select
            Return IMAGE_ROTATION.None
        End Function
        ''' <summary>回転による、基準情報の幅と高さを持つ座標上の矩形の再計算</summary>
        ''' <param name="sizBase">回転されていない状態の値</param>
        ''' <param name="recArea">回転されていない矩形</param>
        ''' <param name="rot">回転方法</param>
        ''' <param name="blnReverse">逆方向の回転として扱う場合True</param>
        Public Shared Function GetNewRectangle(ByVal sizBase As Size, _
                                                  ByVal recArea As Rectangle, _
                                                  rot As IMAGE_ROTATION, _
                                                  Optional blnReverse As Boolean = False _
                                                  ) As Rectangle
            Dim ang As IMAGE_ANGLE = IMAGE_ANGLE.Angle0
            ' A reverse rotation by 90 or 270 is undone by the opposite quarter turn, so 180 is
            ' added first. For example, Rotate90 reversed becomes Angle270. Rotate180 is its own
            ' inverse and needs no adjustment.
            If blnReverse Then
                Select Case rot
                    Case IMAGE_ROTATION.Rotate90, IMAGE_ROTATION.Rotate270
                        '時計回り90°から、幅、高さが変わる。なので裏から読み取る場合はその動作を打ち消す
                        ang = GetNewAngle(ang, IMAGE_ROTATION.Rotate180)
                End Select
            End If
            ang = GetNewAngle(ang, rot)
            Dim intX As Integer
            Dim intY As Integer
            Dim intW As Integer
            Dim intH As Integer

            ' For sizBase 100x50 (W x H) and rectangle (10,5,20,8): Angle90 gives (50-5-8, 10, 8,
            ' 20) = (37,10,8,20) and Angle270 gives (5, 100-10-20, 8, 20) = (5,70,8,20). Both
            ' results lie in the 50x100 rotated space.
            Select Case ang
                Case IMAGE_ANGLE.Angle270
                    '時計回り270＝反時計回り90
                    intX = recArea.Y
                    intY = sizBase.Width - recArea.X - recArea.Width
                    intW = recArea.Height
                    intH = recArea.Width
                Case IMAGE_ANGLE.Angle180
                    ' A half turn mirrors both axes and keeps the size. With the same input this
                    ' gives (70,37,20,8).
                    intX = sizBase.Width - recArea.X - recArea.Width
                    intY = sizBase.Height - recArea.Y - recArea.Height
                    intW = recArea.Width
                    intH = recArea.Height
                Case IMAGE_ANGLE.Angle90
                    intX = sizBase.Height - recArea.Y - recArea.Height
                    intY = recArea.X
                    intW = recArea.Height
                    intH = recArea.Width
                ' Angle0, and any value not matched above, returns the rectangle unchanged.
                Case Else
                    '0
                    intX = recArea.X
                    intY = recArea.Y
                    intW = recArea.Width
                    intH = recArea.Height
            End Select
            Return New Rectangle(intX, intY, intW, intH)
        End Function

    End Class

End Class

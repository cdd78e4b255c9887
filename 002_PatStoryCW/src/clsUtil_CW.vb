' Shared helpers for the rest of the program: SQL literal and LIKE-clause builders, full-width and
' half-width Japanese text conversion, null and blank normalisation, date formatting, per-user
' folders and an XML parameter file, and GDI+ drawing and text measurement. Most members are
' independent Shared functions that call one another: the SQL builders all pass values through
' NullToBlank and ConvEscSingleQuot, GetWideNarrowPattern relies on ConvNarrowChar and
' ConvWideChar, and the parameter methods chain GetAppUserParaXML, GetPath and the XML writer and
' reader. TempFolder and TempFile each own a path made by Path.GetTempFileName and remove it
' through DeleteFile when disposed or re-created. Parameters written by SaveAppUserPara are read
' back by GetAppUserPara under the same node name, so both sides depend on PARAM_NODE_NAME.
Imports System.Xml
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Globalization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices


''' <summary>
''' 共通定数/関数
''' </summary>
Public Class clsUtil_CW


#Region "定数/ENUM"
    ''' <summary>
    ''' Node name shared by SaveAppUserPara and GetAppUserPara. Changing it on one side only means
    ''' saved parameters are no longer found when they are read back.
    ''' </summary>
    Private Const PARAM_NODE_NAME As String = "param" ' パラメータファイルのNode名
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_LARGEICON As Integer = &H0
    Private Const SHGFI_SMALLICON As Integer = &H1

    Public Const DELI_HYPHEN As String = "-"

    ''' <summary>
    ''' 曖昧検索（読み含む）モード
    ''' </summary>
    Public Enum AMBIGUOUS_RETRIEVAL As Integer
        ''' <summary>
        ''' Decides where GetLikeSQL_MDB puts the % wildcard. Front puts it before the keyword, so
        ''' values ending in the keyword match. Backward puts it after, so values starting with it
        ''' match. Both puts it on each side, so values containing it match.
        ''' </summary>
        Front = 0
        Backward = 1
        Both = 2

    End Enum

    ''' <summary>
    ''' 全角文字除去の方向
    ''' </summary>
    Public Enum REMOVE_WIDECHAR As Integer
        ''' <summary>
        ''' Decides which end RemoveWideChar strips: Left strips from the start, Right from the end,
        ''' and Both strips the start first and then the end.
        ''' </summary>
        Right = 0
        Left = 1
        Both = 2
    End Enum

    ''' <summary>
    ''' Japanese locale ID (1041). It is passed to StrConv so that the Wide and Narrow conversions
    ''' use Japanese character width rules.
    ''' </summary>
    Public Const LCID_JP As Integer = &H411

    ''' <summary>
    ''' Sql演算子
    ''' </summary>
    Public Const SQL_OPERATOR_AND As String = "AND"
    Public Const SQL_OPERATOR_OR As String = "OR"
    ''' <summary>
    ''' NOT does not join keywords. GetLikeSQL_MDB puts it in front of the opening parenthesis and
    ''' joins the keywords inside with OR, which gives NOT (a OR b).
    ''' </summary>
    Public Const SQL_OPERATOR_NOT As String = "NOT"
#End Region

#Region "構造体"


    ''' <summary>
    ''' アイコン情報格納用構造体
    ''' </summary>
    Private Structure SHFILEINFO
        ''' <summary>
        ''' The ByValTStr fields with SizeConst store fixed buffers of 260 and 80 characters inside
        ''' the structure, so its marshalled size is fixed and can be passed as cbFileInfo.
        ''' </summary>
        Dim hIcon As IntPtr
        Dim iIcon As IntPtr
        Dim dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Dim szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Dim szTypeName As String
    End Structure

    ''' <summary>
    ''' Declared Ansi, so string arguments and the structure's string buffers are marshalled as ANSI
    ''' text.
    ''' </summary>
    Private Declare Ansi Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr


#End Region

#Region "クラス"

    ''' <summary>
    ''' シリアライザ
    ''' </summary>
    <Serializable()>
    Public Class Serial
        ''' <summary>
        ''' シリアライズ
        ''' </summary>
        Public Shared Function ToBinary(obj As Object) As Byte()
            ' BinaryFormatter throws if any object in the graph is not serializable. The stream is
            ' rewound to position 0 so that the whole serialized length can be read back as one
            ' byte array.
            Dim desrz As BinaryFormatter = New BinaryFormatter()
            Using mstr As MemoryStream = New MemoryStream()
                desrz.Serialize(mstr, obj)
                mstr.Position = 0
                Return New BinaryReader(mstr).ReadBytes(CInt(mstr.Length))
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Pairs an element name with a Hashtable for SaveXMLPara. Each instance becomes one child
    ''' element of root, with one sub-element per key.
    ''' </summary>
    Public Class clsUtilXML

        Private m_strNodeName As String
        Public ReadOnly Property NodeName() As String
            Get
                Return m_strNodeName
            End Get
        End Property

        Private m_htPara As Hashtable
        Public ReadOnly Property HashPara() As Hashtable
            Get
                Return m_htPara
            End Get
        End Property

        ''' <summary>
        ''' Keeps the caller's Hashtable object itself, so changes the caller makes before saving
        ''' appear in the written file.
        ''' </summary>
        Public Sub New(strNodeName As String, htPara As Hashtable)
            Me.m_strNodeName = strNodeName
            Me.m_htPara = htPara
        End Sub

    End Class
    
    ''' <summary>
    ''' テンポラリフォルダ
    ''' </summary>
    Public Class TempFolder
        Implements IDisposable

        ''' <summary>
        ''' m_strDummyFile is the zero-byte file created by Path.GetTempFileName, and it keeps that
        ''' unique name reserved. m_strPath is that file name with a time suffix added and is used
        ''' as the folder. Both are deleted together.
        ''' </summary>
        Private m_strPath As String = "" ' フォルダパス
        Private m_strDummyFile As String = "" ' ダミーファイル
        Private m_blnDisposed As Boolean = False ' Dispose済みフラグ

        ''' <summary>
        ''' Disposeメソッド
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' The flag makes cleanup run only once. The folder is removed whether or not disposing
            ' is True, because the folder on disk is the only thing this object owns.
            If Not m_blnDisposed Then
                If disposing Then
                End If

                ' アンマネージリソースをここで解放する
                RemoveTempFolder()

                ' 終了処理が終わったことにしておく
                m_blnDisposed = True
            End If
        End Sub

        ''' <summary>
        ''' カレントパスを返す（なければ新規作成）
        ''' </summary>
        Public ReadOnly Property CurrentPath() As String
            Get
                ' Creates the folder on first use. Later reads return the same path until
                ' GetTempFolder is called again.
                If m_strPath = "" Then
                    Return GetTempFolder()
                Else
                    Return m_strPath
                End If
            End Get
        End Property

        ''' <summary>
        ''' No.
        ''' </summary>
        Public ReadOnly Property ID() As String
            Get
                ' Creates the folder if needed, so the ID always refers to a live folder. It is
                ' the temp file name without its extension, e.g. "tmpAB12" for
                ' "C:\Temp\tmpAB12.tmp".
                If m_strDummyFile = "" Then Call GetTempFolder()
                Return Path.GetFileNameWithoutExtension(m_strDummyFile)
            End Get
        End Property

        ''' <summary>
        ''' テンポラリフォルダを作成
        ''' </summary>
        Public Function GetTempFolder() As String
            ' Deletes any folder and dummy file from an earlier call first. Paths handed out
            ' before this call, including files copied by CopyFile, stop existing.
            Call RemoveTempFolder()

            ' テンポラリファイルを作成
            Me.m_strDummyFile = Path.GetTempFileName
            ' The folder name is the temp file's full path with HHmmss appended, e.g.
            ' "C:\Temp\tmpAB12.tmp" becomes "C:\Temp\tmpAB12.tmp153045". It cannot be the file's
            ' own path, because that name is already taken by the file.
            Me.m_strPath = Me.m_strDummyFile + Now.ToString("HHmmss")
            ' ディレクトリを作成
            Directory.CreateDirectory(Me.m_strPath)

            Return Me.m_strPath
        End Function

        ''' <summary>
        ''' Copies the file into CurrentPath, which creates the folder if needed. By default the
        ''' source file name is kept. An existing file with the same name is overwritten, and the
        ''' full destination path is returned.
        ''' </summary>
        Public Function CopyFile(strSrcFile As String, Optional strSaveFileName As String = "") As String
            If strSaveFileName = "" Then strSaveFileName = System.IO.Path.GetFileName(strSrcFile)

            Dim strFile As String = System.IO.Path.Combine(Me.CurrentPath, strSaveFileName)
            File.Copy(strSrcFile, strFile, True)

            Return strFile
        End Function

        ''' <summary>
        ''' リソース解放
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' SuppressFinalize tells the runtime that cleanup has already been done for this
            ' object.
            Call Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' テンポラリフォルダ削除
        ''' </summary>
        Private Sub RemoveTempFolder()
            ' The two deletions are in separate Try blocks, so a failure on the dummy file does
            ' not stop the folder from being removed. Errors are swallowed so that Dispose never
            ' throws.
            Try
                If Me.m_strDummyFile <> "" AndAlso System.IO.File.Exists(Me.m_strDummyFile) Then
                    clsUtil_CW.DeleteFile(Me.m_strDummyFile, True)
                End If
            Catch ex As Exception
            End Try

            Try
                If Me.m_strPath <> "" AndAlso System.IO.Directory.Exists(Me.m_strPath) Then
                    System.IO.Directory.Delete(Me.m_strPath, True)
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' テンポラリファイル
    ''' </summary>
    Public Class TempFile
        Implements IDisposable

        ''' <summary>
        ''' ファイル名
        ''' </summary>
        Private m_strFileName As String = ""

        ''' <summary>
        ''' ファイル名
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                Return m_strFileName
            End Get
        End Property

        ''' <summary>
        ''' Dispose済みフラグ
        ''' </summary>
        Private m_blnDisposed As Boolean = False

        ''' <summary>
        ''' 指定されたファイルをコピーしたものをリテンポラリファイルの雛形とする
        ''' </summary>
        ''' <param name="blnMove">True:移動、False:コピー（デフォルト）</param>
        Public Sub New(Optional ByVal strFile As String = "", Optional ByVal blnMove As Boolean = False)

            ' A new temp file is always created first, so FileName is set even when strFile is
            ' empty or missing. In that case it points to an empty file.
            Call GetTempFile()

            If strFile <> "" AndAlso File.Exists(strFile) Then
                If blnMove Then
                    ' File.Move fails if the destination exists, so the empty temp file just
                    ' created is deleted first. The Copy branch instead overwrites it.
                    clsUtil_CW.DeleteFile(Me.m_strFileName, True)
                    File.Move(strFile, Me.m_strFileName)
                Else
                    File.Copy(strFile, Me.m_strFileName, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Disposeメソッド
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Runs the file deletion only once. Later Dispose calls do nothing.
            If Not m_blnDisposed Then
                If disposing Then
                End If

                ' アンマネージリソースをここで解放する
                DeleteTempFile()

                ' 終了処理が終わったことにしておく
                m_blnDisposed = True
            End If
        End Sub

        ''' <summary>
        ''' Dispose
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            'このインスタンスに関するリソースのすべてを解放する
            Call Dispose(True)
            'メモリ容量の大きなオブジェクトの場合は、以下でファイナライザの呼出しを抑制する
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' テンポラリファイルを新規作成
        ''' </summary>
        ''' <remarks>既存のオブジェクトは抹消 にて一時ファイルを作成</remarks>
        Public Function GetTempFile() As String

            ' Deletes the previous temp file before making a new one, so one instance owns at most
            ' one file on disk.
            Call DeleteTempFile()

            ' ファイル名
            Me.m_strFileName = System.IO.Path.GetTempFileName()

            Return Me.m_strFileName

        End Function

        ''' <summary>
        ''' テンポラリファイルが存在するか
        ''' </summary>
        Public Function ExistTempFile() As Boolean

            Return (Me.m_strFileName <> "" AndAlso File.Exists(Me.m_strFileName))

        End Function

        ''' <summary>
        ''' ファイル名を削除
        ''' </summary>
        Private Sub DeleteTempFile()
            ' Errors are swallowed so that Dispose and GetTempFile never fail because a file is
            ' locked.
            Try
                If Me.m_strFileName <> "" AndAlso System.IO.File.Exists(Me.m_strFileName) Then
                    clsUtil_CW.DeleteFile(Me.m_strFileName, True)
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

#End Region

#Region "変数判定・Null判定（Blank判定）"

    ''' <summary>
    ''' 変数のTypeを返す関数
    ''' </summary>
    ''' <typeparam name="T">Type指定</typeparam>
    ''' <param name="var">調べる変数</param>
    ''' <returns>変数のType</returns>
    Public Shared Function GetVarType(Of T)(var As T) As Type
        ' Returns the compile-time type argument, not the runtime type. A variable declared As
        ' Object that holds a String gives Object.
        Return GetType(T)
    End Function

    ''' <summary>
    ''' Null（DBNull.Value）の場合0を返す
    ''' </summary>
    Public Shared Function NullToZero(ByVal objValue As Object) As Object
        ' DBNull and any non-numeric value, including Nothing and "abc", give 0.
        If objValue Is DBNull.Value Then Return 0
        If Not IsNumeric(objValue) Then Return 0

        ' Subtracting 0 under late binding turns a numeric string into a number, e.g. "12" becomes
        ' 12 rather than staying the text "12".
        Return objValue - 0

    End Function

    ''' <summary>
    ''' Null（DBNull.Value）の場合空白を返す
    ''' </summary>
    Public Shared Function NullToBlank(ByVal objValue As Object) As String
        If objValue Is DBNull.Value Then Return ""

        Return "" & objValue
    End Function

    ''' <summary>
    ''' 空白の場合DBNullを返す
    ''' </summary>
    Public Shared Function BlankToDBNull(ByVal objValue As Object) As Object
        ' Only DBNull, Nothing and "" count as blank here. A string of spaces is returned
        ' unchanged.
        If NullToBlank(objValue) = "" Then
            Return DBNull.Value
        Else
            Return objValue
        End If
    End Function

    ''' <summary>
    ''' Nothingなら空白を返す
    ''' </summary>
    Public Shared Function NothingToBlank(ByVal objValue As Object) As String
        If objValue Is Nothing Then
            Return ""
        End If

        Return "" & objValue
    End Function

#End Region

#Region "SQL制御"

    ''' <summary>
    ''' シングルクオートエスケープ
    ''' </summary>
    Public Shared Function ConvEscSingleQuot(ByVal objValue As Object) As String
        ' Doubling each single quote lets the value sit inside a quoted SQL literal, e.g. O'Neil
        ' becomes O''Neil.
        Return "" & Replace(NullToBlank(objValue), "'", "''")
    End Function

    ''' <summary>
    ''' ダブルクオートエスケープ
    ''' </summary>
    Public Shared Function ConvEscDoubleQuot(ByVal objValue As Object) As String
        Return "" & Replace(NullToBlank(objValue), """", """""")
    End Function

    ''' <summary>
    ''' SQLの特殊文字にエスケープ削除
    ''' </summary>
    Public Shared Function ConvSQLAddEscape(ByVal objValue As Object) As String
        ' Single quotes are doubled first. Then backslash is escaped before the others, so the
        ' backslashes added for %, _, [, ] and ^ are not doubled again. The result is meant for a
        ' LIKE pattern that uses backslash as its escape character.
        Dim strVal As String = ConvEscSingleQuot(objValue)

        strVal = Replace(strVal, "\", "\\")
        strVal = Replace(strVal, "%", "\%")
        strVal = Replace(strVal, "_", "\_")
        strVal = Replace(strVal, "[", "\[")
        strVal = Replace(strVal, "]", "\]")
        strVal = Replace(strVal, "^", "\^")

        Return "" & strVal

    End Function

    ''' <summary>
    ''' Escapes LIKE wildcards by putting them in brackets. Square brackets are first swapped for
    ''' the {[} and {]} placeholders, so the brackets added around % and _ are not escaped a second
    ''' time. For example, a_[b becomes a[_][[]b.
    ''' </summary>
    Public Shared Function ConvSQLAddEscape_MDB(ByVal objValue As Object) As String
        Dim strVal As String = ConvEscSingleQuot(objValue)

        strVal = Replace(strVal, "[", "{[}")
        strVal = Replace(strVal, "]", "{]}")
        strVal = Replace(strVal, "%", "[%]")
        strVal = Replace(strVal, "_", "[_]")

        ' Only now are the placeholders turned into the bracket-escaped forms [[] and []].
        strVal = Replace(strVal, "{[}", "[[]")
        strVal = Replace(strVal, "{]}", "[]]")

        Return "" & strVal

    End Function

    ''' <summary>
    ''' Like文用SQL
    ''' </summary>
    ''' <param name="strField">検索したい項目名</param>
    ''' <param name="strVal">探したい文字（半角スペースは空白で複数の条件となる）</param>
    ''' <param name="ambRet">曖昧検索フラグ</param>
    ''' <param name="strAndOrType">複数キーワード間の処理（クラス内定数）</param>
    ''' <returns>Like文用SQLを返す（WHEREは入らず）</returns>
    Public Shared Function GetLikeSQL_MDB(ByVal strField As String, ByVal strVal As String, _
                                          Optional ByVal ambRet As AMBIGUOUS_RETRIEVAL = AMBIGUOUS_RETRIEVAL.Both, Optional ByVal strAndOrType As String = SQL_OPERATOR_OR) As String

        Dim i As Integer
        Dim strSplit() As String
        Dim strSql As String = ""

        Dim strAndOr As String = SQL_OPERATOR_OR
        If strAndOrType = SQL_OPERATOR_AND Then strAndOr = SQL_OPERATOR_AND

        ' Trim removes half-width spaces at the ends. The regex then collapses each run of
        ' half-width or full-width spaces into one space. A leading full-width space becomes a
        ' leading space, which Split turns into an empty first element.
        Dim strWk As String = System.Text.RegularExpressions.Regex.Replace("" & Trim("" & strVal) & "", "[" + Regex.Escape(" 　") + "]+", " ")
        strSplit = Split(strWk, " ")
        Dim lngMax As Integer = UBound(strSplit)
        For i = 0 To lngMax
            ' Skips the empty elements that a leading or trailing collapsed space leaves behind. A
            ' blank strVal therefore gives "" and no condition at all.
            If "" & strSplit(i) <> "" Then
                If strSql = "" Then
                    ' The first keyword opens the group, with NOT in front when strAndOrType is
                    ' NOT. Later keywords are joined with AND only when AND was asked for, and
                    ' with OR otherwise.
                    If strAndOrType = SQL_OPERATOR_NOT Then strSql = strSql & " NOT "
                    strSql = strSql & " ("
                Else
                    strSql = strSql & " " & strAndOr & " "
                End If
                strSql = strSql & " " & strField & " LIKE '"
                Select Case ambRet
                    Case AMBIGUOUS_RETRIEVAL.Front, AMBIGUOUS_RETRIEVAL.Both
                        strSql = strSql & "%"
                End Select
                ' Example: field NAME, text "ab c", mode Both, type OR gives " ( NAME LIKE '%ab%'
                ' OR  NAME LIKE '%c%'  )". Each keyword is escaped separately, so wildcards typed
                ' by the user match literally.
                strSql = strSql & ConvSQLAddEscape_MDB(strSplit(i))
                Select Case ambRet
                    Case AMBIGUOUS_RETRIEVAL.Backward, AMBIGUOUS_RETRIEVAL.Both
                        strSql = strSql & "%"
                End Select
                strSql = strSql & "' "
            End If
        Next i

        ' The closing parenthesis is added only when a group was opened, so a blank search returns
        ' an empty string.
        If strSql <> "" Then
            strSql = strSql & " )"
        End If

        Return strSql

    End Function


    ''' <summary>
    ''' データ型（文字型）を SQL 用の文字列へ変換
    ''' </summary>
    ''' <param name="objValue">変換する値（文字列）</param>
    ''' <returns>SQL 用文字列</returns>
    Public Shared Function ConvSQLChar(ByVal objValue As Object) As String
        ' A blank value gives an unquoted NULL keyword. Anything else becomes a quoted literal
        ' with its single quotes doubled.
        If NullToBlank(objValue) = "" Then
            Return "NULL"
        Else
            Return "'" & ConvEscSingleQuot(objValue) & "'"
        End If
    End Function
    ''' <summary>
    ''' Returns the operator together with the value, ready to append after a column name. A blank
    ''' value gives " IS NULL" or " IS NOT NULL", because comparing with = NULL matches no rows in
    ''' SQL. Otherwise it gives " = 'x'" or " &lt;&gt; 'x'".
    ''' </summary>
    Public Shared Function ConvSQLChar_WhereEqual(ByVal objValue As Object, Optional ByVal blnNot As Boolean = False) As String
        Dim strSQL As String
        If NullToBlank(objValue) = "" Then
            strSQL = "NULL"
            If blnNot Then strSQL = "NOT " & strSQL
            strSQL = " IS " & strSQL
        Else
            strSQL = "'" & ConvEscSingleQuot(objValue) & "'"
            If blnNot Then
                strSQL = " <> " & strSQL
            Else
                strSQL = " = " & strSQL
            End If
        End If

        Return strSQL
    End Function


    ''' <summary>
    ''' データ型（数値型）を SQL 用に変換
    ''' </summary>
    ''' <param name="objValue">変換する値（数値）</param>
    ''' <returns>SQL 用文字列</returns>
    Public Shared Function ConvSQLNum(ByVal objValue As Object) As String
        ' The Decimal result is converted to a string implicitly. Values that IsNumeric rejects,
        ' including Nothing and DBNull, give the unquoted NULL keyword.
        If IsNumeric(objValue) Then
            Return CDec(objValue)
        Else
            Return "NULL"
        End If
    End Function

    ''' <summary>
    ''' データ型（数値型）を SQL 用に変換
    ''' </summary>
    ''' <param name="objValue">変換する値（数値）</param>
    ''' <returns>SQL 用文字列</returns>
    Public Shared Function ConvSQLNum_WhereEqual(ByVal objValue As Object, Optional ByVal blnNot As Boolean = False) As String
        Dim strSQL As String
        ' Uses IsDecimal rather than IsNumeric, so numbers outside the Decimal round trip also
        ' give " IS NULL" or " IS NOT NULL".
        If IsDecimal(objValue) Then
            strSQL = CDec(objValue)
            If blnNot Then
                strSQL = " <> " & strSQL
            Else
                strSQL = " = " & strSQL
            End If
        Else
            strSQL = "NULL"
            If blnNot Then strSQL = "NOT " & strSQL
            strSQL = " IS " & strSQL
        End If

        Return strSQL
    End Function
#End Region

#Region "触っていいやつか"

    ''' <summary>
    ''' エクセルのシート名をSQL文用に変換
    ''' </summary>
    Public Shared Function GetExecTableName(ByVal strSheetName As String) As String

        ' The sheet name is wrapped in brackets with a $ suffix, which is the table-name form used
        ' for spreadsheet sheets in OLE DB SQL, e.g. Sheet1 becomes [Sheet1$].
        Return "[" & strSheetName & "$]"
    End Function

    ''' <summary>
    ''' エクセルの項目名をSQL文用に変換
    ''' </summary>
    Public Shared Function GetExceFieldName(ByVal strFieldName As String) As String
        Return "[" & strFieldName & "]"

    End Function
#End Region

#Region "使用厳禁"

    ''' <summary>
    ''' 漢字漢数字の場合アラビア数字に変換
    ''' </summary>
    Public Shared Function ConvOrdinalToNumber2(ByVal strText As String) As String
        Dim strOK As String
        Dim lngPos As Long
        Dim strA As String
        Dim i As Integer

        Dim strRet As String = ""

        If IsNothing(strText) Then Return ""

        '' 漢数字を1つ1つアラビア数字に置換する
        strOK = "〇一二三四五六七八九十"
        strA = ""
        ' Each character is looked up in the numeral list, and its position minus one is appended.
        ' Characters not in the list are dropped, so 一〇五 gives 105. 十 has the eleventh position
        ' and so appends "10".
        For i = 1 To Len(strText)
            lngPos = InStr(strOK, Mid(strText, i, 1))
            If lngPos <> 0 Then
                strA = (lngPos - 1).ToString
                strRet = strRet & strA
            End If
        Next i

        Return "" & strRet

    End Function

    ''' <summary>
    ''' 半角数字・アルファベット・ハイフンを全角→半角
    ''' </summary>
    Public Shared Function ConvNarrowCharMix(ByVal strText As String) As String
        Dim strWk As String
        Dim strRet As String = ""

        strWk = ""
        ' Empty input and Nothing both return "", because = compares Nothing as an empty string.
        If strText = "" Then Return ""
        Dim i As Integer
        For i = 1 To Len(strText)
            strWk = Mid(strText, i, 1)
            ' Only full-width letters, digits and the full-width hyphen are narrowed, one
            ' character at a time. Kana, kanji and symbols keep their width. For example, ＡＢ－１２カ
            ' becomes AB-12カ.
            If Regex.IsMatch("" & strWk, "[\dＡ-Ｚａ-ｚ－]") Then
                strWk = StrConv(strWk, VbStrConv.Narrow, LCID_JP)
            End If
            strRet = strRet & strWk
        Next i

        Return strRet
    End Function

    ''' <summary>
    ''' 全角・半角の違いを無視して比較する
    ''' </summary>
    Public Shared Function CompareIgnoreWidth(ByVal strText1 As String, ByVal strText2 As String) As Boolean
        ' Both sides are narrowed in the same way, so only letters, digits and hyphens are
        ' compared regardless of width.
        Return ConvNarrowCharMix("" & strText1) = ConvNarrowCharMix("" & strText2)
    End Function

    ''' <summary>
    ''' 全角・半角の違いを無視して正規表現パターンと全体一致するか
    ''' </summary>
    Public Shared Function CompareIgnoreWidth_RegExp(ByVal strText As String, ByVal strPattern As String) As Boolean
        ' The pattern is wrapped in a non-capturing group with anchors, so it must match the whole
        ' narrowed text and alternations inside it stay grouped.
        Return Regex.IsMatch(ConvNarrowCharMix("" & strText), "^(?:" & strPattern & ")$")
    End Function

    Public Shared Function ConvNarrowChar(ByVal strText As String) As String
        Dim f As String
        Dim d As String
        Dim strWk As String
        Dim strRet As String

        If strText = "" Then Return ""

        ' These three characters are replaced by ASCII placeholder text before StrConv, which
        ' leaves ASCII unchanged. They are restored afterwards, so their width is kept while all
        ' other full-width characters are narrowed.
        Dim dic As New Dictionary(Of String, String)
        dic.Add("−", "###@@@%%%NG_HYPHEN%%%@@@###")
        dic.Add("–", "###@@@%%%NG_HYPHEN_2%%%@@@###")
        dic.Add("＇", "###@@@%%%NG_QUOTE%%%@@@###")

        strRet = strText
        For Each d In dic.Keys
            strRet = Replace(strRet, d, dic.Item(d))
        Next d

        ' StrConv Narrow converts every character that has a half-width form, including katakana,
        ' not only letters and digits.
        strWk = StrConv(strRet, VbStrConv.Narrow, LCID_JP)

        For Each f In dic.Keys
            strWk = Replace(strWk, dic.Item(f), f)

        Next f

        strRet = strWk

        Return strRet

    End Function

    Public Shared Function ConvWideChar(ByVal strText As String) As String
        Dim f As String
        Dim d As String

        If strText = "" Then Return ""

        ' The placeholders are already full-width, so StrConv Wide leaves them alone. The ASCII
        ' double quote is also protected here, so it stays half-width in the result.
        Dim dic As New Dictionary(Of String, String)
        dic.Add("−", "＃＃＃＠＠＠％％％ＮＧ＿ＨＹＰＨＥＮ％％％＃＃＃＠＠＠")
        dic.Add("–", "＃＃＃＠＠＠％％％ＮＧ＿ＨＹＰＨＥＮ＿２％％％＃＃＃＠＠＠")
        dic.Add("＇", "＃＃＃＠＠＠％％％ＮＧ＿ＱＵＯＴＥ％％％＃＃＃＠＠＠")
        dic.Add("""", "＃＃＃＠＠＠％％％ＤＯＵＢＬＥ＿ＱＵＯＴＥ％％％＃＃＃＠＠＠")

        Dim strRet As String = strText
        For Each d In dic.Keys
            strRet = Replace(strRet, d, dic.Item(d))
        Next d

        ' After widening, the ASCII apostrophe has become a full-width apostrophe, which the next
        ' step changes to a right single quotation mark. The full-width apostrophe from the input
        ' is protected by its placeholder and comes back unchanged.
        Dim strWk As String = StrConv(strRet, VbStrConv.Wide, LCID_JP)

        ' ワイドシングル→ワイドクオート
        strWk = Replace(strWk, StrConv("'", VbStrConv.Wide, LCID_JP), "’")

        For Each f In dic.Keys
            strWk = Replace(strWk, dic.Item(f), f)

        Next f

        strRet = strWk

        Return strRet

    End Function

    ''' <summary>
    ''' （全角の）ハイフン対策 → 半角にそろえる
    ''' </summary>
    Public Shared Function ConvHyphen(ByVal strText As String) As String
        If IsNothing(strText) Then Return ""

        Dim strRet As String = strText
        ' The long-vowel marks are converted as well, so a katakana word that contains ー also ends
        ' up with a hyphen.
        strRet = Replace(strRet, "ー", "-")     ' 全角の長音
        strRet = Replace(strRet, "ｰ", "-")      ' 半角の長音
        strRet = Replace(strRet, "―", "-")     ' 全角ハイフン
        strRet = Replace(strRet, "‐", "-")     ' 半角ハイフン

        Return "" & strRet

    End Function

    ''' <summary>
    ''' 文字列が英数字がチェック
    ''' </summary>
    ''' <param name="strValue">チェック対象文字列</param>
    ''' <param name="blnCaseBlank">True:空白の場合OK、False:空白の場合NG</param>
    ''' <returns>True:OK、False:NG</returns>
    Public Shared Function CheckEisuji(ByVal strValue As String, Optional ByVal blnCaseBlank As Boolean = True) As Boolean
        ' 戻り値を初期化
        Dim blnReturn As Boolean = False

        ' Empty input returns blnCaseBlank. Otherwise every character must be an ASCII letter or
        ' digit, so full-width letters fail.
        If strValue = "" Then
            ' 空白の場合blnCaseBlankに帰る
            blnReturn = blnCaseBlank
        Else
            ' 英数字チェック
            blnReturn = System.Text.RegularExpressions.Regex.IsMatch("" & strValue, "^[a-zA-Z0-9]*$")
        End If


        Return blnReturn
    End Function

    ''' <summary>
    ''' 文字列が数値かどうかチェック
    ''' </summary>
    ''' <param name="strValue">チェック対象文字列</param>
    ''' <param name="blnCaseBlank">True:空白の場合OK、False:空白の場合NG</param>
    ''' <returns>True:OK、False:NG</returns>
    Public Shared Function CheckNumeric(ByVal strValue As String, Optional ByVal blnCaseBlank As Boolean = True) As Boolean
        ' 戻り値を初期化
        Dim blnReturn As Boolean = False

        ' Only ASCII digits pass, so signs, decimal points and full-width digits all give False.
        If strValue = "" Then
            ' 空白の場合blnCaseBlankに帰る
            blnReturn = blnCaseBlank
        Else
            ' 数値チェック
            blnReturn = System.Text.RegularExpressions.Regex.IsMatch("" & strValue, "^[0-9]*$")
        End If

        Return blnReturn
    End Function

    ''' <summary>
    ''' Decimalに変換できるか
    ''' </summary>
    Public Shared Function IsDecimal(ByVal objValue As Object) As Boolean
        Dim decVal As Decimal
        Dim objNum As Object

        ' The value is trimmed and turned into text first, so Nothing and DBNull become "" and
        ' fail IsNumeric.
        Dim strVal As String = Trim("" & objValue)
        If IsNumeric(strVal) Then
            ' The value goes through Double and back to text before Decimal.TryParse. A number
            ' whose Double text uses exponent form, such as 1E+30, is not accepted by TryParse and
            ' gives False.
            objNum = CDbl(strVal) - 0
            If Decimal.TryParse(CStr(objNum), decVal) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 指定桁で四捨五入
    ''' </summary>
    ''' <param name="decVal">対象値</param>
    ''' <param name="intDigits">小数点以下の桁数（0以下は整数部の桁）</param>
    Public Shared Function Round(ByVal decVal As Decimal, ByVal intDigits As Integer) As Decimal
        Dim decUnit As Decimal
        Dim decWk As Decimal

        ' A positive intDigits becomes a format with that many decimals. Zero or a negative value
        ' keeps format "0" and rounds at a power of ten instead.
        Dim strFmt As String = "0"
        decUnit = 1
        If intDigits > 0 Then
            strFmt = strFmt & "." & New String("0"c, intDigits)
        Else
            decUnit = CDec(Math.Pow(10, 0 - intDigits))
        End If

        ' The value is divided by the unit, rounded by Format, and multiplied back. With -2,
        ' 1234.567 becomes 12.34567, then 12, then 1200. With 2, it becomes 1234.57.
        decWk = decVal / decUnit
        decWk = CDec(Format(decWk, strFmt))

        Return decWk * decUnit
    End Function

#End Region

#Region "ユーザファイル関連"

    ''' <summary>
    ''' ユーザごとのパス名
    ''' </summary>
    Public Shared Function GetUserMachineName() As String

        ' Joins the machine and the logged-on user names with an underscore, e.g. PC01_user.
        Return Environment.MachineName & "_" & Environment.UserName

    End Function

#End Region

#Region "フォルダ/ファイル関連"

    ''' <summary>
    ''' カレントディレクトリ取得
    ''' </summary>
    Public Shared Function GetBasePath() As String

        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' 各ユーザディレクトリ取得
    ''' </summary>
    ''' <param name="strProductName">プロダクト名</param>
    ''' <returns>ユーザー単位のファイル格納パス</returns>
    Public Shared Function GetAppUserPath(Optional ByVal strProductName As String = "") As String

        If strProductName = "" Then
            strProductName = My.Application.Info.AssemblyName
        End If

        ' Builds Documents\CompanyName\ProductName and creates each missing level. An empty
        ' company name is skipped by GetPath.
        Dim strPath As String = GetPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Application.Info.CompanyName)
        strPath = GetPath(strPath, strProductName)

        Return strPath
    End Function

    ''' <summary>
    ''' 各ユーザディレクトリ取得
    ''' </summary>
    Public Shared Function GetLocalAppPath(Optional ByVal strProductName As String = "") As String

        If strProductName = "" Then
            strProductName = My.Application.Info.AssemblyName
        End If

        Dim strPath As String = GetPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), My.Application.Info.CompanyName)
        strPath = GetPath(strPath, strProductName)

        Return strPath

    End Function

    ''' <summary>
    ''' パス取得
    ''' </summary>
    Public Shared Function GetAppUserParaXML(Optional ByVal strProductName As String = "") As String

        If strProductName = "" Then
            strProductName = My.Application.Info.AssemblyName
        End If

        ' The parameter file sits in the per-user folder and is named after the product, e.g.
        ' MyApp_ini.xml.
        Return Path.Combine(GetAppUserPath(strProductName), strProductName & "_ini.xml")
    End Function

    ''' <summary>
    ''' ディレクトリ作成
    ''' </summary>
    Public Shared Sub CreateDir(ByVal strPath As String)
        If System.IO.Directory.Exists(strPath) = False Then
            System.IO.Directory.CreateDirectory(strPath)
        End If
    End Sub

    ''' <summary>
    ''' フォルダパス取得
    ''' </summary>
    Public Shared Function GetPath(ByVal strParentPath As String, ByVal strSubFolder As String) As String
        Dim strFolder() As String
        Dim i As Integer

        Dim strPath As String = strParentPath

        ' strSubFolder may hold several levels separated by backslashes. Each non-empty part is
        ' added and created in turn, so doubled, leading or trailing backslashes do no harm.
        strFolder = Split(strSubFolder, "\")
        If UBound(strFolder) >= 0 Then
            For i = LBound(strFolder) To UBound(strFolder)
                If "" & strFolder(i) <> "" Then
                    strPath = Path.Combine(strPath, strFolder(i))
                    If Not Directory.Exists(strPath) Then Call CreateDir(strPath)
                End If
            Next i
        End If

        Return strPath
    End Function

    ''' <summary>
    ''' パス配下のファイルリストを返す
    ''' </summary>
    Public Shared Function GetFilesInDir(ByVal strPath As String, ByVal strPtn As String, Optional ByVal opt As System.IO.SearchOption = System.IO.SearchOption.TopDirectoryOnly) As String()
        Dim strFiles As String()
        Dim strFiles2 As String()

        ' 再帰パターンじゃなかったらそのまま
        Dim lstFiles As New List(Of String)
        ' In the top-level mode, any error such as a missing folder or denied access returns an
        ' empty array instead of throwing.
        If opt = SearchOption.TopDirectoryOnly Then
            Try
                strFiles = Directory.GetFiles(strPath, strPtn, System.IO.SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                strFiles = lstFiles.ToArray
            End Try
            Return strFiles
        End If

        ' In the recursive mode, errors while listing the starting folder itself are not caught
        ' and reach the caller.
        lstFiles.AddRange(Directory.GetFiles(strPath, strPtn, System.IO.SearchOption.TopDirectoryOnly))

        strFiles2 = Directory.GetDirectories(strPath)
        For Each d As String In strFiles2
            Try
                ' Each subfolder is searched recursively in the same mode. A subfolder that fails
                ' is skipped with everything under it. A folder's own files come before those of
                ' its subfolders.
                lstFiles.AddRange(clsUtil_CW.GetFilesInDir(d, strPtn, System.IO.SearchOption.AllDirectories))
            Catch ex As Exception

            End Try
        Next d

        strFiles = lstFiles.ToArray()

        Return strFiles
    End Function
#End Region

#Region "改行関連"

    ''' <summary>
    ''' 改行をLfに変換
    ''' </summary>
    Public Shared Function ConvCrLfToLf(ByVal strText As String) As String

        ' CrLf is replaced before a bare Cr, so a CrLf pair turns into one Lf rather than two.
        strText = Replace(strText, vbCrLf, vbLf)
        strText = Replace(strText, vbCr, vbLf)
        Return "" & strText

    End Function

    ''' <summary>
    ''' 改行をCrLfに変換
    ''' </summary>
    Public Shared Function ConvLfToCrLf(ByVal strText As String) As String

        ' Expects text with Lf line ends only. An existing CrLf would get an extra Cr, so
        ' ConvCrLfToLf can be applied first.
        strText = Replace(strText, vbLf, vbCrLf)

        Return "" & strText

    End Function

#End Region

#Region "ワイド文字処理"

    ''' <summary>
    ''' 半角文字が出現する直前までの全角文字を返す
    ''' </summary>
    Public Shared Function RemoveWideChar(ByVal strText As String, ByVal rmvWC As REMOVE_WIDECHAR) As String
        Dim i As Integer
        Dim strRet As String = strText

        Select Case rmvWC
            Case REMOVE_WIDECHAR.Left, REMOVE_WIDECHAR.Both
                ' A character counts as wide when it takes more than one byte in Shift_JIS. Wide
                ' characters are removed from the start until a half-width one appears. When the
                ' string becomes empty, IsHankaku("") is True and the loop stops.
                For i = 1 To Len(strRet)
                    If IsHankaku(Left(strRet, 1)) Then
                        Exit For
                    Else
                        strRet = Right(strRet, Len(strRet) - 1)
                    End If
                Next i

        End Select

        ' Then the same is done from the end. With Both, ＡＢc１2ア becomes c１2: Ａ and Ｂ go from the
        ' left, ア from the right, and the inner １ stays.
        Select Case rmvWC
            Case REMOVE_WIDECHAR.Right, REMOVE_WIDECHAR.Both
                For i = 1 To Len(strRet)
                    If IsHankaku(Right(strRet, 1)) Then
                        Exit For
                    Else
                        strRet = Left(strRet, Len(strRet) - 1)
                    End If
                Next i

        End Select

        Return strRet
    End Function

#End Region

#Region "日付関連"
    ''' <summary>
    ''' 日付かどうか
    ''' </summary>
    Public Shared Function IsDateValue(ByVal objDate As Object) As Boolean
        Dim blnRet As Boolean

        ' Any exception from IsDate is turned into False, so this method never throws.
        Try
            ' 日付型変換できるなら true
            blnRet = IsDate(objDate)
        Catch ex As Exception
            blnRet = False
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' 日付型 --> 文字列 "yyyyMMdd" 形式
    ''' </summary>
    Public Shared Function ConvDateToYYYYMMDD(ByVal datDate As Date) As String
        Return datDate.ToString("yyyyMMdd")
    End Function

    ''' <summary>
    ''' 文字列（or 日付型) --> 文字列 "yyyyMMdd" 形式
    ''' </summary>
    Public Shared Function ConvStrDateToYYYYMMDD(ByVal objDate As Object) As String
        If IsDateValue(objDate) Then
            ' Passing a non-Date object to the Date parameter relies on implicit conversion.
            ' IsDateValue has already checked that the conversion works.
            Return ConvDateToYYYYMMDD(objDate)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' 文字列 --> 日付型
    ''' </summary>
    ''' <param name="strYYYYMMDD">yyyyMMdd 形式の何か</param>
    Public Shared Function ConvYYYYMMDDToDate(ByVal strYYYYMMDD As String) As Date
        ' The eight digits are turned into a slash-separated date string first, so IsDate and
        ' CDate see a form they can parse.
        Dim strDate As String = ConvYYYYMMDDToStrDate(strYYYYMMDD, "yyyy/MM/dd")

        If clsUtil_CW.IsDateValue(strDate) Then
            Return CDate(strDate)
        Else
            ' For a Date result, Nothing is Date.MinValue. Callers must treat that value as "not a
            ' date".
            Return Nothing
        End If
    End Function

    Public Shared Function ConvYYYYMMDDToStrDate(ByVal strYYYYMMDD As String, ByVal strFmt As String) As String
        ' Characters 1–4, 5–6 and 7–8 are joined with slashes. Input that is too short or not
        ' numeric gives a string that IsDate rejects, and "" is returned.
        Dim strVal As String = Mid(strYYYYMMDD, 1, 4) & "/" & Mid(strYYYYMMDD, 5, 2) & "/" & Mid(strYYYYMMDD, 7, 2)

        If clsUtil_CW.IsDateValue(strVal) Then
            Return GetFormatDate(strVal, strFmt)
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' 曜日付き日付文字列を返す
    ''' </summary>
    Public Shared Function GetDateWithWeekday(ByVal objDate As Object, ByVal strFmt As String) As String

        Dim strVal As String = Trim("" & objDate)
        ' The trimmed text is checked, but the original object is converted. The weekday is
        ' appended in full-width parentheses as the first character of the current culture's
        ' weekday name.
        If IsDateValue(strVal) Then
            Dim dat As Date = CDate(objDate)
            Return clsUtil_CW.GetFormatDate(dat, strFmt) & "（" & Microsoft.VisualBasic.Left(Microsoft.VisualBasic.WeekdayName(Microsoft.VisualBasic.Weekday(dat)), 1) & "）"

        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' 日付書式変換（和暦必要な時も考慮）
    ''' </summary>
    ''' <param name="objDate">日付</param>
    ''' <param name="strFmt">日付書式</param>
    Public Shared Function GetFormatDate(ByVal objDate As Object, ByVal strFmt As String, Optional ByVal blnRetBlankWhenNotDate As Boolean = False, Optional ByVal blnJP As Boolean = False) As String
        Dim cul As New CultureInfo("ja-JP", True)

        ' The Japanese imperial calendar is used only when blnJP is True. Era format specifiers in
        ' strFmt then give era names and years. Otherwise the current culture's Gregorian calendar
        ' is used.
        cul.DateTimeFormat.Calendar = New JapaneseCalendar

        Dim strVal As String = Trim("" & objDate)

        If IsDateValue(strVal) Then
            If blnJP Then
                ' 和暦にしたい時
                Return CDate(strVal).ToString(strFmt, cul)
            Else
                Return CDate(strVal).ToString(strFmt)
            End If
        Else
            ' A non-date input is returned as its trimmed text, unless blnRetBlankWhenNotDate asks
            ' for "".
            If blnRetBlankWhenNotDate Then
                Return ""
            Else
                Return strVal

            End If
        End If

    End Function

#End Region

#Region "矢印画像"


    ''' <summary>
    ''' 矢印
    ''' </summary>
    Public Enum DROW_ARROW As Integer
        Right = 0
        Left = 1
        Up = 2
        Down = 3
    End Enum

    ''' <summary>
    ''' 矢印の画像をつくる
    ''' </summary>
    ''' <param name="intWidth">空白領域含める幅</param>
    ''' <param name="intHeight">空白領域含める高さ</param>
    ''' <param name="dar">矢印の方向</param>
    ''' <param name="intArrowWidth">矢印線の太さ</param>
    ''' <param name="clr">矢印線の色</param>
    Public Shared Function GetImgArrow(ByVal intWidth As Integer, ByVal intHeight As Integer, _
                                       ByVal dar As DROW_ARROW, ByVal intArrowWidth As Integer, _
                                       ByVal clr As Color) As Bitmap

        ' The caller owns the returned Bitmap and must dispose it. The Graphics and Pen are
        ' disposed here.
        Dim img As New Bitmap(intWidth, intHeight)
        Dim g As Graphics = Graphics.FromImage(img)
        Dim p As New Pen(clr, intArrowWidth)
        ' The arrow head is drawn at the line's end point, so the end point decides the direction.
        p.EndCap = LineCap.ArrowAnchor

        Select Case dar
            Case DROW_ARROW.Right
                ' The line runs through the middle from edge to edge. For example, width 40 and
                ' height 20 draw from (0,10) to (40,10). For odd sizes CInt rounds the half to
                ' even, so 21/2 gives 10.
                g.DrawLine(p, 0, CInt(intHeight / 2), intWidth, CInt(intHeight / 2))
            Case DROW_ARROW.Left
                g.DrawLine(p, intWidth, CInt(intHeight / 2), 0, CInt(intHeight / 2))
            Case DROW_ARROW.Up
                g.DrawLine(p, CInt(intWidth / 2), intHeight, CInt(intWidth / 2), 0)
            Case DROW_ARROW.Down
                g.DrawLine(p, CInt(intWidth / 2), 0, CInt(intWidth / 2), intHeight)
        End Select

        g.Dispose()
        p.Dispose()

        Return img
    End Function


#End Region

#Region "パラメータ関連"

    ''' <summary>
    ''' パラメータファイル保存
    ''' </summary>
    Public Shared Sub SaveAppUserPara(ByVal htPara As Hashtable)
        ' Wraps the table in one node named by PARAM_NODE_NAME and writes it to the per-user file,
        ' replacing the whole file.
        Dim strXML As String = GetAppUserParaXML()

        Dim xml(0) As clsUtilXML
        xml(0) = New clsUtilXML(PARAM_NODE_NAME, htPara)

        SaveXMLPara(strXML, xml)

    End Sub

    ''' <summary>
    ''' 複数のハッシュテーブルをノード単位に分けてXMLで保存
    ''' </summary>
    Public Shared Sub SaveXMLPara(ByVal strXML As String, ByVal ParamArray xml() As clsUtilXML)
        Dim htPara As Hashtable
        Dim i As Integer
        Dim strKey As String
        Dim strNodeName As String

        ' The file is overwritten, not merged. Output is root, then one element per clsUtilXML,
        ' then one child element per key holding its value as text, with line breaks between
        ' elements.
        Using twrt As New XmlTextWriter(strXML, System.Text.Encoding.GetEncoding("UTF-8"))

            twrt.WriteStartDocument()
            twrt.WriteWhitespace(vbCrLf)

            ' ルートノード
            twrt.WriteStartElement("root")
            twrt.WriteWhitespace(vbCrLf)

            For i = 0 To xml.Length - 1
                strNodeName = xml(i).NodeName
                htPara = xml(i).HashPara

                twrt.WriteStartElement(strNodeName)
                twrt.WriteWhitespace(vbCrLf)
                ' Each key is used directly as an element name, so keys must be valid XML names.
                ' Each value is written through CStr, so Nothing is written as an empty element.
                For Each strKey In htPara.Keys
                    twrt.WriteElementString(strKey, CStr(htPara(strKey)))
                    twrt.WriteWhitespace(vbCrLf)
                Next strKey
                twrt.WriteEndElement()
                twrt.WriteWhitespace(vbCrLf)

            Next i

            ' ルートノードEND
            twrt.WriteEndElement()
            twrt.WriteWhitespace(vbCrLf)

            twrt.WriteEndDocument()
        End Using

    End Sub

    ''' <summary>
    ''' パラメータファイルから値取得
    ''' </summary>
    ''' <returns>キー：XPath(左側)、値：ノードの value</returns>
    Public Shared Function GetAppUserPara(Optional ByVal strProductName As String = "") As Hashtable
        Dim htPara As New Hashtable
        htPara.Clear()

        ' A missing file, a missing node or any read error gives an empty Hashtable. Callers
        ' cannot tell "no settings" apart from "unreadable settings".
        Try
            Dim strPath As String = GetAppUserParaXML(strProductName)

            If File.Exists(strPath) Then
                htPara = GetXMLParaToHash(strPath, PARAM_NODE_NAME)
            End If
        Catch ex As Exception
        End Try

        Return htPara
    End Function

    ''' <summary>
    ''' XMLデータを指定されたパスから parent 配下の nodeName のデータをハッシュテーブル化
    ''' </summary>
    ''' <param name="strXML">Xml Path</param>
    ''' <returns>キー：項目名、値：値 （ハッシュテーブル）</returns>
    Public Shared Function GetXMLParaToHash(ByVal strXML As String, ByVal strNodeName As String) As Hashtable
        Dim htPara As New Hashtable

        htPara.Clear()

        ' DataSet.ReadXml infers one table per repeated element name, with a column for each child
        ' element. The child elements of the named node therefore come back as columns of a single
        ' row.
        Dim dtb As DataTable = GetXMLParaToDataTable(strXML, strNodeName)

        For Each dcl As DataColumn In dtb.Columns
            Dim strKey As String = dcl.ColumnName
            ' Only the first row is read, and every value comes back as a string. If the node is
            ' absent, the table is Nothing and Columns throws, which GetAppUserPara catches.
            htPara(strKey) = "" & dtb.Rows.Item(0).Item(strKey)
        Next dcl

        Return htPara
    End Function

    ''' <summary>
    ''' XMLデータを指定されたパスからデータテーブル化
    ''' </summary>
    ''' <param name="strXML">XMLパス</param>
    ''' <param name="strNodeName">対象のNode名</param>
    ''' <returns>データテーブル</returns>
    Public Shared Function GetXMLParaToDataTable(ByVal strXML As String, ByVal strNodeName As String) As DataTable
        Dim dst As New DataSet

        Dim xrs As New XmlReaderSettings()
        ' DTDs are rejected and no external resources are resolved. A file that contains a DTD
        ' therefore raises an error instead of being loaded.
        xrs.DtdProcessing = DtdProcessing.Prohibit
        xrs.XmlResolver = Nothing
        Using xrd As XmlReader = XmlReader.Create(strXML, xrs)
            dst.ReadXml(xrd)
        End Using

        ' Returns Nothing when the XML has no table with this name.
        Return dst.Tables.Item(strNodeName)

    End Function

#End Region

#Region "データ型変換"

    ''' <summary>
    ''' 文字列 --> 真偽値
    ''' </summary>
    Public Shared Function ConvStrToBln(ByVal strFlg As String) As Boolean
        strFlg = "" & strFlg

        ' Only the exact text "1" is True. "true", " 1" and Nothing all give False, which matches
        ' the "1"/"0" from ConvBlnToStr.
        Return strFlg.Equals("1")
    End Function

    ''' <summary>
    ''' 真偽値 --> 文字列
    ''' </summary>
    Public Shared Function ConvBlnToStr(ByVal blnFlag As Boolean) As String
        If blnFlag Then
            Return "1"
        Else
            Return "0"
        End If

    End Function

#End Region

#Region "ファイルダイアログ関連"

    ''' <summary>
    ''' ファイルダイアログでファイル指定に設定
    ''' </summary>
    ''' <param name="blnSetLatestFile">True:ファイル名を設定、False:ファイル名を設定しない</param>
    Public Shared Sub SetFileDlg_FileInfo(ByVal strFileName As String, ByVal dlg As System.Windows.Forms.FileDialog, ByVal blnSetLatestFile As Boolean)
        Dim strFolder As String

        Dim strLatest As String = ""
        Try
            ' An existing folder is used as is. Otherwise the path is split into its folder and,
            ' if asked, its file name.
            If Directory.Exists(strFileName) Then
                strFolder = strFileName
            Else
                strFolder = Path.GetDirectoryName(strFileName)

                If blnSetLatestFile Then strLatest = Path.GetFileName(strFileName)
            End If

            ' InitialDirectory is changed only when the folder exists. FileName is always set, and
            ' cleared when no file name is wanted.
            If Directory.Exists(strFolder) Then dlg.InitialDirectory = strFolder
            dlg.FileName = strLatest

        Catch ex As Exception
            ' A path that cannot be parsed falls back to the user's Documents folder.
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End Try

    End Sub

#End Region

#Region "カウント処理（Len,IsHangakuなど）"

    ''' <summary>
    ''' 半角ならTrueを返す
    ''' </summary>
    Public Shared Function IsHankaku(ByVal strText As String) As Boolean
        Dim enc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim i As Integer
        For i = 1 To Len(strText)
            ' Each character is encoded on its own. More than one Shift_JIS byte means full-width,
            ' and empty input gives True. A character that Shift_JIS cannot encode is replaced by
            ' a one-byte fallback and so counts as half-width.
            If enc.GetByteCount(Mid(strText, i, 1)) > 1 Then
                Return False
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' LenB関数（Shift_JISのバイト数）
    ''' </summary>
    Public Shared Function LenB(ByVal strText As String) As Integer

        ' Counts Shift_JIS bytes, e.g. "aあ" gives 3. Appending "" lets Nothing count as 0.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strText & "")

    End Function

    ''' <summary>
    ''' 文字列にフォーマットを適用
    ''' </summary>
    ''' <param name="strText">Format元の文字列（書式あり）</param>
    ''' <param name="args">適用するアイテム（パラメータ）</param>
    ''' <returns>フォーマットを適用した文字列</returns>
    Public Shared Function GetStringFormat(ByVal strText As String, ByVal ParamArray args() As String) As String

        ' With no arguments the text is returned unchanged, so braces in it are not read as format
        ' items and cannot raise a format error.
        If args.Length = 0 Then
            Return strText
        End If

        Return String.Format(strText, args)

    End Function
#End Region

#Region "文字数取り出し・フォーマット"

    ''' <summary>
    ''' 改行を除く
    ''' </summary>
    Public Shared Function RemoveCrLf(ByVal strVal As String) As String
        Dim strRet As String = Replace(strVal, vbCr, "")
        strRet = Replace(strRet, vbLf, "")

        Return "" & strRet
    End Function

    ''' <summary>
    ''' 文字列を指定回数繰り返す
    ''' </summary>
    Public Shared Function RepeatString(ByVal strVal As String, ByVal intInterval As Integer) As String
        Dim i As Integer

        Dim strBlank As String = ""
        ' A count of zero or less returns "".
        For i = 1 To intInterval
            strBlank = strBlank & strVal
        Next i

        Return "" & strBlank
    End Function

    ''' <summary>
    ''' 複数行にしたテキストトリム
    ''' </summary>
    Public Shared Function TrimMultiLine(ByVal strVal As String) As String
        Dim strRet As String = "" & Trim(strVal) & ""
        ' Leading and trailing whitespace, including line breaks and full-width spaces, is
        ' removed. Whitespace between lines is kept.
        strRet = Regex.Replace("" & strRet, "^(\s|　)+", "")
        strRet = Regex.Replace("" & strRet, "(\s|　)+$", "")

        Return "" & strRet

    End Function

    Public Shared Sub MRComObject(Of T As Class)(ByRef objCom As T)
        If objCom Is Nothing Then Exit Sub

        Try
            ' 同じだからこの処理でOK
            If Marshal.IsComObject(objCom) Then
                ' FinalReleaseComObject releases every reference the runtime wrapper holds. The
                ' Finally block sets the caller's variable to Nothing even if the release throws,
                ' because the variable is passed ByRef.
                Marshal.FinalReleaseComObject(objCom)
            End If
        Finally
            objCom = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' 全角文字の指定文字数分の幅を返す
    ''' </summary>
    Public Shared Function GetWideStringWidth(ByVal intNo As Integer, ByVal fnt As Font) As Integer
        If intNo <= 0 Then Return 0

        Dim dblWidth As Double
        Dim szf As SizeF
        Using bmp As New Bitmap(1000, 1000)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' N copies of a fixed full-width character are measured with GDI+. The bitmap only
                ' provides a Graphics to measure with.
                szf = g.MeasureString(RepeatString("亚", intNo), fnt)
            End Using
        End Using

        ' Adds half a character of room and rounds up. A measured 100 for 5 characters gives 100 ×
        ' 5.5 / 5 = 110.
        dblWidth = szf.Width * (intNo + 0.5) / intNo

        Return CInt(Math.Ceiling(dblWidth))
    End Function

    ''' <summary>
    ''' 全角文字の指定文字数分の幅を返す（テキストボックス用）
    ''' </summary>
    Public Shared Function GetWideStringWidth_TextBox(ByVal intNo As Integer, ByVal fnt As Font) As Integer
        If intNo <= 0 Then Return 0

        Dim bmp As New Bitmap(1000, 1000)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' Measures with GDI through TextRenderer, the way a TextBox draws text, and returns that
        ' width with no extra room added.
        Dim intWidth As Integer = TextRenderer.MeasureText(g, RepeatString("亚", intNo), fnt).Width
        g.Dispose()
        bmp.Dispose()

        Return intWidth
    End Function

    ''' <summary>
    ''' 指定幅で折り返した文字列の高さを返す
    ''' </summary>
    Public Shared Function GetStringHeight(ByVal strText As String, ByVal intWidth As Integer, ByVal fnt As Font) As Integer
        If strText = "" Then Return 0

        Dim bmp As New Bitmap(intWidth, 1000)
        Dim dblHeight As Double
        Dim dblLineHeight As Double
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim intLines As Integer
        Dim szf As SizeF

        ' The height of one character gives the line height used to count wrapped lines.
        szf = g.MeasureString("亚", fnt, New SizeF(intWidth, 1000))
        dblLineHeight = szf.Height

        szf = g.MeasureString(strText, fnt, New SizeF(intWidth, 1000))
        ' The wrapped text's height divided by the line height, rounded, gives the number of
        ' lines.
        intLines = CInt(Math.Round(szf.Height / dblLineHeight))

        g.Dispose()
        bmp.Dispose()

        ' Adds half a line of room and rounds up. A line of 15 and text height 45 give 3 lines,
        ' and 45 × 3.5 / 3 = 52.5 becomes 53.
        dblHeight = szf.Height * (intLines + 0.5) / intLines

        Return CInt(Math.Ceiling(dblHeight))
    End Function

    ''' <summary>
    ''' ストリームをコピー
    ''' </summary>
    Public Shared Sub CopyStream(ByVal srmSrc As Stream, ByVal srmDst As Stream)
        Dim bytBuf(4096) As Byte
        Dim intLen As Integer = 0

        Do
            ' Copies 4096-byte chunks from each stream's current position until Read returns 0.
            ' Neither stream is rewound or closed.
            intLen = srmSrc.Read(bytBuf, 0, 4096)
            If intLen > 0 Then
                srmDst.Write(bytBuf, 0, intLen)
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' HTML用の色コードを返す
    ''' </summary>
    Public Shared Function GetHtmlColorCode(ByVal clr As Color) As String
        ' Rebuilding the colour from its ARGB value drops its named identity, so ToHtml gives
        ' "#RRGGBB" rather than a name like "Red". Alpha is ignored.
        Return ColorTranslator.ToHtml(Color.FromArgb(clr.ToArgb()))
    End Function

    ''' <summary>
    ''' ユーザ名を英数字と16進数の文字列にして返す
    ''' </summary>
    Public Shared Function GetUserNameToHex() As String
        Dim strRet As String = ""

        ' Loads the current Windows identity before Name is read, so the name has the form given
        ' by the Windows login, e.g. with a domain prefix.
        My.User.InitializeWithWindowsUser()
        Dim strUser As String = My.User.Name

        Dim i As Integer
        Dim strChar As String
        Dim bytChar() As Byte
        Dim j As Integer
        For i = 1 To strUser.Length
            strChar = Mid(strUser, i, 1)
            ' ASCII letters and digits are kept. Any other character becomes "_" followed by its
            ' UTF-8 bytes in hex, e.g. "a b" becomes "a_20b" and a backslash becomes "_5C".
            If Regex.IsMatch("" & strChar, "^[0-9A-Za-z]$") Then
                strRet = strRet & strChar
            Else
                bytChar = System.Text.Encoding.UTF8.GetBytes(strChar)
                If bytChar.Length > 0 Then
                    strRet = strRet & "_"
                    For j = 0 To bytChar.Length - 1
                        strRet = strRet & bytChar(j).ToString("X2")
                    Next j
                End If
            End If
        Next i

        ' An empty user name gives "Default", so the result is never empty.
        If strRet = "" Then strRet = "Default"

        Return strRet
    End Function

    ''' <summary>
    ''' アルファベット・アラビア数字・漢字を半角にしたパターンつくる
    ''' </summary>
    ''' <param name="strText">フォーマット対象文字列</param>
    ''' <returns>正規表現パターン</returns>
    Public Shared Function GetWideNarrowPattern(ByVal strText As String, Optional ByVal blnTreatSameAsSpaceChar As Boolean = True) As String
        Dim i As Integer
        Dim strChar As String
        Dim strNChar As String
        Dim strWChar As String
        Dim strRet As String = ""

        ' 文字列から空白（ワイド文字列含む）を組み合わせたもの('\s+') を '\s*' に置換する
        If blnTreatSameAsSpaceChar Then strText = System.Text.RegularExpressions.Regex.Replace("" & strText & "", "\s+", " ")

        ' Builds a regex that finds the text with any mix of widths. Each space becomes \s*, which
        ' also matches no space at all, and all other characters are escaped. When
        ' blnTreatSameAsSpaceChar is False, only literal half-width spaces become \s*.
        For i = 1 To Len(strText)
            strChar = Mid(strText, i, 1)

            If strChar = " " Then
                strRet = strRet & "\s*"

            ElseIf Regex.IsMatch("" & strChar & "", "[\dA-Za-zＡ-Ｚａ-ｚ\-－]") Then
                ' Letters, digits and hyphens of either width get both forms. Ａ1 b gives
                ' [AＡ][1１]\s*[bｂ].
                strNChar = ConvNarrowChar(strChar)
                strWChar = ConvWideChar(strChar)

                If strWChar = strNChar Then
                    strRet = strRet & Regex.Escape(strChar)
                Else
                    ' When the narrow form is longer than one character, only the wide form is
                    ' matched. When both forms are the same, the character is escaped as is.
                    If strNChar.Length > 1 Then
                        strRet = strRet & Regex.Escape(strWChar)
                    Else
                        strRet = strRet & "[" & Regex.Escape(strNChar) & Regex.Escape(strWChar) & "]"
                    End If

                End If
            Else
                strRet = strRet & Regex.Escape(strChar)

            End If

        Next i

        Return strRet

    End Function


#End Region

#Region "削除"
    ''' <summary>
    ''' 空白を削除（半角スペース全角スペース以外にも何らかの空白があればそれも）
    ''' </summary>
    Public Shared Function RemoveIncludedSpace(ByVal strText As String) As String

        ' Removes every whitespace character, including full-width spaces, tabs and line breaks,
        ' not only at the ends.
        Return System.Text.RegularExpressions.Regex.Replace("" & strText & "", "\s+", "")
    End Function

    ''' <summary>
    ''' HTMLのタグを削除
    ''' </summary>
    Public Shared Function RemoveTextTag(ByVal strText As String, Optional ByVal blnKeepSuffix As Boolean = False) As String
        Dim strRet As String = strText

        ' To keep sup and sub tags, they are first rewritten as {[{sup}]}-style placeholders
        ' without their attributes, so the tag-removal regex does not match them.
        If blnKeepSuffix Then strRet = Regex.Replace("" & strRet & "", "<(/?su[pb])(\s+[^>]*)?/?>", "{[{$1}]}", RegexOptions.IgnoreCase)

        ' 250mgのようなもの（10>=,<5 mgのようなもの） を残しつつHTMLのタグだけ削除する
        strRet = Regex.Replace("" & strRet & "", "</?[A-Za-z][A-Za-z0-9]*(\s[^>]*)?/?>", "")

        ' The placeholders become bare tags again, e.g. <sup class="x"> comes back as <sup>. Tags
        ' are matched only when a letter follows < or </, so text like <5 mg stays.
        If blnKeepSuffix Then
            strRet = Replace(strRet, "{[{", "<")
            strRet = Replace(strRet, "}]}", ">")
        End If

        Return strRet

    End Function

#End Region

#Region "矩形"
    ''' <summary>
    ''' Rectangleの重なりを考慮して返す
    ''' </summary>
    Public Shared Function IsIntersectRectangle(ByVal rec1 As Rectangle, ByVal rec2 As Rectangle, ByVal dblRatio As Double) As Boolean
        ' 先ずは重なるかどうか
        If rec1.IntersectsWith(rec2) Then
            Dim recInsec As Rectangle = Rectangle.Intersect(rec1, rec2)
            ' Edges that only touch do not count as intersecting, and False is returned before any
            ' area is compared.
            Dim dblArea As Double = recInsec.Width * recInsec.Height

            ' 重なりが大きかったら True
            Return dblArea > rec1.Width * rec1.Height * dblRatio OrElse _
                   dblArea > rec2.Width * rec2.Height * dblRatio

        Else
            Return False
        End If
    End Function
#End Region

#Region "文字列反転"

    ''' <summary>
    ''' 逆順の文字列を返す
    ''' </summary>
    Public Shared Function GetReverseString(ByVal strText As String) As String
        Dim strRet As String = ""
        ' Walks the string from its last character to its first, one UTF-16 character at a time.
        For i As Integer = strText.Length To 1 Step -1
            strRet = strRet & Mid(strText, i, 1)
        Next i

        Return strRet
    End Function

#End Region

#Region "Htmlタグ処理"

    ''' <summary>
    ''' 指定タグを取得して指定属性を返す
    ''' </summary>
    ''' <param name="strTag">対象Htmlタグ</param>
    ''' <param name="strAttrName">取得したい属性名</param>
    Public Shared Function GetAttrByTagHtml(ByVal strTag As String, ByVal strAttrName As String) As String
        Dim strRet As String = ""

        ' Takes the first "name=" match, with no spaces around "=". The result is HTML-decoded, so
        ' &amp; gives &.
        Dim mat As Match = Regex.Match("" & strTag & "", "(?<![\w\-:.])" & Regex.Escape(strAttrName) & "=([^>]+)", RegexOptions.IgnoreCase)
        ' 属性の値
        If mat.Success Then
            Dim strVal As String = mat.Groups(1).Value

            ' クオーテションに囲まれた文字列ならその値 or クオーテーションで囲まれてなかったらタグが終わるまでの文字列
            Dim strQ As String = Strings.Left(strVal, 1)

            ' A quoted value ends at the next matching quote, e.g. "x.html" title=t gives x.html.
            ' A missing or empty closing quote leaves "".
            Select Case strQ
                Case "'", """"
                    Dim lngPos As Integer = InStr(2, strVal, strQ)
                    If lngPos > 2 Then strRet = Mid(strVal, 2, lngPos - 2)

                Case Else
                    ' An unquoted value ends at the first whitespace, e.g. title=t alt=u gives t.
                    Dim mat2 As Match = Regex.Match(strVal, "^[^\s]+")
                    If mat2.Success Then strRet = mat2.Value
                    
            End Select
        End If

        ' 文字参照文字があった場合
        Return HttpUtility.HtmlDecode(strRet)
    End Function

#End Region

#Region "日本語文字"
    ''' <summary>
    ''' 表示用のテキスト情報を返す（不明を含む）
    ''' </summary>
    Public Shared Function GetDisplayText(ByVal strText As String) As String
        ' Trim removes only half-width spaces, and Nothing becomes "". A blank value is shown as
        ' （不明）.
        Dim strRet As String = Trim(strText)

        If strRet = "" Then
            Return "（不明）"
        Else
            Return strRet
        End If

    End Function

#End Region

#Region "フォーム関連"
    ''' <summary>
    ''' フォームが閉じられているかどうかを返す
    ''' </summary>
    Public Shared Function IsFormClosed(ByVal frm As System.Windows.Forms.Form) As Boolean
        ' A form that was never created or has been disposed both count as closed.
        Return frm Is Nothing OrElse frm.IsDisposed
    End Function

#End Region

    ''' <summary>
    ''' ファイル削除
    ''' </summary>
    Public Shared Sub DeleteFile(ByVal strFile As String, Optional ByVal blnThrowErr As Boolean = True)

        Dim lngErrCount As Integer = 0     ' エラーが発生した回数

        Do
            Try
                If strFile <> "" AndAlso System.IO.File.Exists(strFile) Then
                    ' The attributes are reset to Normal first, because File.Delete refuses
                    ' read-only files. A file that does not exist is silently skipped.
                    File.SetAttributes(strFile, FileAttributes.Normal)
                    System.IO.File.Delete(strFile)
                End If
            Catch ex As Exception
                If blnThrowErr Then
                    Throw ex
                Else
                    ' With blnThrowErr False, failures are counted. After the fourth failure the
                    ' loop ends without an error, so there are at most four attempts.
                    lngErrCount = lngErrCount + 1
                    If lngErrCount > 3 Then Exit Do
                    ' 1秒待ってから再トライ
                    Dim datNext As DateTime = DateAdd(DateInterval.Second, 1, Now)
                    ' Busy-waits until one second has passed before retrying.
                    Do While datNext > Now
                    Loop

                    ' RETRY is just before Loop, so jumping there runs the Do again and retries
                    ' the deletion.
                    GoTo RETRY
                    
                End If
            End Try

            ' Reached only after a successful attempt, or when there was nothing to delete, and
            ' ends the retry loop.
            Exit Do

RETRY:
        Loop
    End Sub
End Class

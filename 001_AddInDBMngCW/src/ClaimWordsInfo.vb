' Holds the claim-word dictionary in memory as five DataTables and persists them to one XML file
' with its schema: exception phrases with a use flag and a match type, accepted terms, excluded
' numeral units, excluded chemical signs, and a table of two alert thresholds. The constructor
' resets everything to empty tables and, unless told not to, GetClaimWordsInfo loads the user's
' file, fills defaults and upgrades older file versions. The Add, Del and Clear methods edit the
' tables in place and commit each change at once. SaveClaimWordsInfo writes all five tables plus a
' VERSION table taken from m_verCurrent. The accepted-term regex pattern is cached, and the cache
' is dropped whenever the accepted terms change or are reloaded.
Imports System.IO
Imports System.Data

Partial Public Class clsPatStory_Common_CW_BL
    Partial Public Class ClaimWordsInfo
        ''' <summary>
        ''' Version written into saved files; GetClaimWordsInfo compares a loaded file's version
        ''' against 4.4, 4.6 and 4.7 to choose which upgrade steps run.
        ''' </summary>
        Const CLAIM_WORD_INFO_CURRENT_VERSION_MAJOR As Integer = 4
        Const CLAIM_WORD_INFO_CURRENT_VERSION_MINOR As Integer = 7

        ''' <summary>
        ''' Display labels for the four exception match types; GetExceptTypeName and
        ''' GetExceptTypeByName translate between these labels and the EXCEPT_TYPE values stored as
        ''' strings in the exception table.
        ''' </summary>
        Const EXCEPT_TYPE_EQUAL As String = "语句和此语一致时"
        Const EXCEPT_TYPE_START As String = "语句从此语开始时"
        Const EXCEPT_TYPE_FINISH As String = "语句以此语结束时"
        Const EXCEPT_TYPE_INCLUDE As String = "语句里包含此语时"

        Dim m_dtExcept As DataTable
        Dim m_dtAccept As DataTable
        Dim m_dtAlertInfo As DataTable
        Dim m_dtUnit As DataTable
        Dim m_dtChemSign As DataTable
        ''' <summary>
        ''' Version stamped into the VERSION table on every save; SetInit sets it from the
        ''' constants.
        ''' </summary>
        Dim m_verCurrent As Version

        ''' <summary>
        ''' Lazily built caches: Nothing means not yet built, so the matching property builds the
        ''' pattern on its next read.
        ''' </summary>
        Dim m_strAcceptPtn As String = Nothing
        Dim m_strPrefixPtn As String = Nothing      ' DocID を取り出すための Prefix の Pattern

        ''' <summary>
        ''' SetInit runs first so the tables exist even when blnFillInfo is False; in that case the
        ''' object starts with empty lists and nothing is read from disk.
        ''' </summary>
        Sub New(Optional ByVal blnFillInfo As Boolean = True)
            SetInit()

            If blnFillInfo Then
                GetClaimWordsInfo()
            End If
        End Sub

        ''' <summary>
        ''' 除外文(除外語句を含んでいるか)判断用DataTable
        ''' </summary>
        ReadOnly Property dtExcept() As DataTable
            Get
                Return m_dtExcept
            End Get
        End Property

        ''' <summary>
        ''' 用語
        ''' </summary>
        Public ReadOnly Property dtAccept(Optional ByVal blnAddProgrammedWord As Boolean = True) As DataTable
            Get
                ' Callers get a copy, so edits to the returned table neither reach the stored
                ' terms nor invalidate the cached AcceptPtn.
                Dim dt As DataTable = m_dtAccept.Copy

                Return dt
            End Get
        End Property

        ''' <summary>
        ''' 除外数詞
        ''' </summary>
        ReadOnly Property dtUnit() As DataTable
            Get
                Return m_dtUnit
            End Get
        End Property

        ''' <summary>
        ''' 除外化合物記号
        ''' </summary>
        ReadOnly Property dtChemSign() As DataTable
            Get
                Return m_dtChemSign
            End Get
        End Property

        ''' <summary>
        ''' レベルEの閾値
        ''' </summary>
        Property Limit_E() As Integer
            Get
                ' Reads the first row of the alert table, which must therefore hold a row; the
                ' column is String typed, so the stored text is converted with CInt and a
                ' non-numeric value throws.
                Return CInt(m_dtAlertInfo.Rows(0)(KEY_LEVEL_E_RATIO_LIMIT))
            End Get
            Set(ByVal value As Integer)
                ' The integer is stored as text because the column is String typed, and it reaches
                ' the file only when SaveClaimWordsInfo runs.
                m_dtAlertInfo.Rows(0)(KEY_LEVEL_E_RATIO_LIMIT) = value
            End Set
        End Property

        ''' <summary>
        ''' レベルWの閾値
        ''' </summary>
        Property Limit_W() As Integer
            Get
                Return CInt(m_dtAlertInfo.Rows(0)(KEY_LEVEL_W_RATIO_LIMIT))
            End Get
            Set(ByVal value As Integer)
                m_dtAlertInfo.Rows(0)(KEY_LEVEL_W_RATIO_LIMIT) = value
            End Set
        End Property

        ''' <summary>
        ''' DocID を取り出すための Prefix の正規表現 Pattern
        ''' </summary>
        ReadOnly Property PrefixPtn() As String
            Get
                ' Built on first read by GetPrefixPtn and reused on later reads.
                If Me.m_strPrefixPtn Is Nothing Then
                    GetPrefixPtn()
                End If

                Return Me.m_strPrefixPtn
            End Get
        End Property

        ''' <summary>
        ''' 「用語」の Regex Pattern
        ''' </summary>
        ReadOnly Property AcceptPtn() As String
            Get
                ' Rebuilt on the next read after AddAcceptWord, ClearAcceptWord or
                ' GetClaimWordsInfo resets the cache to Nothing.
                If Me.m_strAcceptPtn Is Nothing Then
                    GetAcceptPtn()
                End If

                Return Me.m_strAcceptPtn
            End Get
        End Property

        ''' <summary>
        ''' データ保存用xmlファイル名
        ''' </summary>
        ReadOnly Property XMLFileName() As String
            Get
                Dim strFName As String = GetXMLFileName()

                ' Reading this property has a side effect: when no file exists yet, the current
                ' in-memory lists are written so the returned path names an existing file.
                If File.Exists(strFName) = False Then
                    SaveClaimWordsInfo()
                End If

                Return strFName
            End Get
        End Property


        ''' <summary>
        ''' 設置したデータを取得する 
        ''' </summary>
        Sub GetClaimWordsInfo()
            Dim blnUseInit As Boolean = True
            Dim dt As DataTable
            Dim ds As New DataSet
            Dim dr As DataRow
            Dim strFName As String

            Try
                ' Starts from fresh empty tables so nothing from a previous load survives; tables
                ' the file does not replace, such as Unit and ChemSign for files before 4.4, stay
                ' empty.
                CreateEmptyClaimWordsInfoTables()

                strFName = clsUtil_CW.GetAppUserPath("PatStoryCW")
                strFName = Path.Combine(strFName, XML_CLAIM_WORDS_INFO)

                ' With no file, the system exception words are added to the empty tables, but
                ' nothing is saved here.
                If File.Exists(strFName) Then
                    blnUseInit = False
                    ' ReadSchema restores the column types that SaveClaimWordsInfo wrote with
                    ' WriteSchema.
                    ds.ReadXml(strFName, XmlReadMode.ReadSchema)

                    'Version
                    dt = ds.Tables("VERSION")
                    ' A file without a VERSION row fails here, and the catch below discards
                    ' everything loaded and passes the error on.
                    dr = dt.Rows(0)
                    Dim verFileLoaded As Version
                    ' Only major and minor are stored, so a file saved as 4.5 compares above 4.4
                    ' and below 4.6, and takes every upgrade step below.
                    verFileLoaded = New Version(CInt(dr("MAJOR")), CInt(dr("MINOR")))

                    '除外文(除外語句を含んでいるか)判断用DataTable
                    m_dtExcept = ds.Tables(TABLE_EXCEPT_WORDS)
                    ' Files lacking the use column get it added so the default-filling loop below
                    ' can write to it.
                    If m_dtExcept.Columns.Contains(KEY_USE) = False Then
                        m_dtExcept.Columns.Add(KEY_USE, GetType(String))
                    End If

                    For Each dr In m_dtExcept.Rows
                        ' Concatenating with an empty string turns DBNull into an empty string, so
                        ' missing and empty values both count as blank; blanks default to in use
                        ' and to the Include match type.
                        If "" & dr(KEY_USE) = "" Then
                            dr(KEY_USE) = clsUtil_CW.ConvBlnToStr(True)
                        End If

                        If "" & dr(KEY_EXCEPT_TYPE) = "" Then
                            dr(KEY_EXCEPT_TYPE) = CStr(EXCEPT_TYPE.Include)
                        End If
                    Next
                    ' Commits the defaults so they count as original values rather than pending
                    ' edits.
                    m_dtExcept.AcceptChanges()

                    m_dtAccept = ds.Tables(TABLE_ACCEPT_WORDS)
                    m_dtAlertInfo = ds.Tables(TABLE_ALERT_INFO)

                    ' A 4.3 file keeps the empty Unit and ChemSign tables created above, while a
                    ' 4.4 or later file replaces them with its own.
                    If verFileLoaded >= New Version(4, 4) Then
                        m_dtUnit = ds.Tables(TABLE_UNIT)
                        m_dtChemSign = ds.Tables(TABLE_CHEM_SIGN)
                    End If

                    ' Files older than 4.6 are cleaned and saved as 4.7 once the 4.7 upgrade below
                    ' has run.
                    If verFileLoaded < New Version(4, 6) Then
                        RemoveInitWordBeforeVer4_6()

                        Me.m_verCurrent = New System.Version(4, 7)
                    End If

                    ' Also runs for files older than 4.6, before their save, so these changes
                    ' reach the file with it.
                    If verFileLoaded < New Version(4, 7) Then
                        AddSystemExceptWord()
                        DelSystemExceptWord()
                    End If

                    If verFileLoaded < New Version(4, 6) Then
                        SaveClaimWordsInfo()
                    End If
                Else
                    AddSystemExceptWord()
                End If
            Catch ex As Exception
                ' Any failure while reading discards the partly loaded lists, leaves empty tables
                ' and is passed on to the caller, so no save overwrites the file with them.
                CreateEmptyClaimWordsInfoTables()
                Throw
            Finally
                ' Runs on success and failure alike, so AcceptPtn is always rebuilt from whatever
                ' accept table is now held.
                m_strAcceptPtn = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Maps a stored type code to its display label; an unknown or blank code gives an empty
        ''' string.
        ''' </summary>
        Public Function GetExceptTypeName(ByVal strType As String) As String
            Select Case strType
                Case CStr(EXCEPT_TYPE.Equal)
                    Return EXCEPT_TYPE_EQUAL
                Case CStr(EXCEPT_TYPE.Start)
                    Return EXCEPT_TYPE_START
                Case CStr(EXCEPT_TYPE.Finish)
                    Return EXCEPT_TYPE_FINISH
                Case CStr(EXCEPT_TYPE.Include)
                    Return EXCEPT_TYPE_INCLUDE
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Reverse of GetExceptTypeName, and shared so it works without loading the dictionary; an
        ''' unknown label gives an empty string.
        ''' </summary>
        Public Shared Function GetExceptTypeByName(ByVal strName As String) As String
            Select Case strName
                Case EXCEPT_TYPE_EQUAL
                    Return CStr(EXCEPT_TYPE.Equal)
                Case EXCEPT_TYPE_START
                    Return CStr(EXCEPT_TYPE.Start)
                Case EXCEPT_TYPE_FINISH
                    Return CStr(EXCEPT_TYPE.Finish)
                Case EXCEPT_TYPE_INCLUDE
                    Return CStr(EXCEPT_TYPE.Include)
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' 除外語句追加
        ''' </summary>
        ''' <remarks>存在する場合、追加しないので注意要</remarks>
        Public Function AddExceptWord(ByVal strWord As String, ByVal strType As String, ByVal blnUse As Boolean) As Boolean
            Dim exceptword As String = strWord
            Dim exceptTypeKey As String = strType
            Dim dr As DataRow
            Dim drs() As DataRow
            Dim blnAdd As Boolean = False
            Dim blnMod As Boolean = False
            Dim blnModUse As Boolean = False
            Dim blnModType As Boolean = False

            ' A row counts as a duplicate only when both the trimmed word and the type code match,
            ' so one word may be stored once per type; blnUse is stored but takes no part in the
            ' match, and a blank word is not rejected.
            exceptword = Trim(exceptword)

            drs = (From drRow As DataRow In m_dtExcept.Rows
                   Where drRow(KEY_WORD) = exceptword AndAlso
                         drRow(KEY_EXCEPT_TYPE) = exceptTypeKey
                  ).ToArray

            ' Returns True only when a row was added; an existing match is left unchanged,
            ' including its use flag.
            If drs.Length = 0 Then
                dr = m_dtExcept.NewRow
                dr(KEY_USE) = clsUtil_CW.ConvBlnToStr(blnUse)
                dr(KEY_WORD) = exceptword
                dr(KEY_EXCEPT_TYPE) = exceptTypeKey
                m_dtExcept.Rows.Add(dr)
                m_dtExcept.AcceptChanges()
                blnAdd = True

            End If
            Return blnAdd
        End Function

        ''' <summary>
        ''' 用語追加
        ''' </summary>
        ''' <remarks>存在する場合、追加しないので注意要</remarks>
        Public Sub AddAcceptWord(ByVal strWord As String)
            Dim acceptword As String = strWord
            Dim dr As DataRow
            Dim drs() As DataRow

            acceptword = Trim(acceptword)
            ' Blank input is ignored, and the trimmed word is the duplicate key, so " abc " and
            ' "abc" count as the same term.
            If acceptword = "" Then Return

            drs = (From drRow As DataRow In m_dtAccept.Rows
                   Where drRow(KEY_WORD) = acceptword
                  ).ToArray

            If drs.Length = 0 Then
                dr = m_dtAccept.NewRow
                dr(KEY_WORD) = Trim(acceptword)
                m_dtAccept.Rows.Add(dr)
                m_dtAccept.AcceptChanges()
                ' Dropping the cache forces AcceptPtn to be rebuilt with the new list on its next
                ' read.
                Me.m_strAcceptPtn = Nothing
            End If
        End Sub

        ''' <summary>
        ''' 数詞追加
        ''' </summary>
        Public Sub AddUnit(ByVal strUnit As String)
            Dim dr As DataRow
            Dim unit As String = strUnit

            unit = Trim(unit)
            ' Blank input is skipped, but no duplicate check is made, so adding the same unit
            ' twice stores two rows.
            If unit = "" Then Exit Sub
            dr = m_dtUnit.NewRow
            dr(KEY_WORD) = Trim(unit)
            m_dtUnit.Rows.Add(dr)
            m_dtUnit.AcceptChanges()
        End Sub

        ''' <summary>
        ''' 化合物記号追加
        ''' </summary>
        Public Sub AddChemSign(ByVal strSign As String)
            ' Blank input is skipped, but duplicate signs are not filtered out.
            Dim chemsign As String = strSign
            Dim dr As DataRow
            If Trim(chemsign) = "" Then Exit Sub
            dr = m_dtChemSign.NewRow
            dr(KEY_WORD) = Trim(chemsign)
            m_dtChemSign.Rows.Add(dr)
            m_dtChemSign.AcceptChanges()
        End Sub

        ''' <summary>
        ''' 除外語句の削除
        ''' </summary>
        Public Sub ClearExceptWord()
            m_dtExcept.Rows.Clear()
            Me.m_dtExcept.AcceptChanges()
        End Sub

        ''' <summary>
        ''' 用語の削除
        ''' </summary>
        Public Sub ClearAcceptWord()
            m_dtAccept.Rows.Clear()
            Me.m_dtAccept.AcceptChanges()
            ' The cached pattern is dropped along with the terms so it is rebuilt from the emptied
            ' list.
            Me.m_strAcceptPtn = Nothing
        End Sub

        ''' <summary>
        ''' 除外数詞の削除
        ''' </summary>
        Public Sub ClearUnit()
            m_dtUnit.Rows.Clear()
            m_dtUnit.AcceptChanges()
        End Sub

        ''' <summary>
        ''' 化合物記号の削除
        ''' </summary>
        Public Sub ClearChemSign()
            m_dtChemSign.Rows.Clear()
            m_dtChemSign.AcceptChanges()
        End Sub

        ''' <summary>
        ''' データ保存時呼び出し
        ''' </summary>
        Public Sub SaveClaimWordsInfo()
            Dim dtVersion As DataTable
            Dim ds As New DataSet
            Dim strFName As String

            strFName = GetXMLFileName()

            ds.DataSetName = DATASET_CLAIM_WORDS_INFO

            ' The file is stamped with m_verCurrent, not the version that was read, so any save
            ' marks the file with that version.
            dtVersion = GetdtVersion(Me.m_verCurrent)

            ' Merge brings each table into the new DataSet under its own table name, which
            ' GetClaimWordsInfo later uses to find it.
            ds.Merge(dtVersion)
            ds.Merge(m_dtExcept)
            ds.Merge(m_dtAccept)
            ds.Merge(m_dtAlertInfo)
            ds.Merge(m_dtUnit)
            ds.Merge(m_dtChemSign)

            ' WriteSchema stores column types with the data, so GetClaimWordsInfo can read them
            ' back with ReadSchema.
            ds.WriteXml(strFName, XmlWriteMode.WriteSchema)
        End Sub

        Public Function DelExceptWord(ByVal strWord As String, ByVal strType As String, ByVal blnUse As Boolean) As Boolean
            Dim exceptword As String = strWord
            Dim exceptTypeKey As String = strType
            Dim dr As DataRow
            Dim drs() As DataRow
            Dim blnExe As Boolean = False

            exceptword = Trim(exceptword)

            ' Matches on trimmed word and type only. The rows are collected into an array first so
            ' they can be removed without changing the Rows collection while it is being
            ' enumerated.
            drs = (From drRow As DataRow In m_dtExcept.Rows
                   Where drRow(KEY_WORD) = exceptword AndAlso
                         drRow(KEY_EXCEPT_TYPE) = exceptTypeKey
                  ).ToArray

            ' Every matching row is removed; returns True if at least one was.
            If drs.Length <> 0 Then
                For Each dr In drs
                    m_dtExcept.Rows.Remove(dr)
                Next
                m_dtExcept.AcceptChanges()
                blnExe = True

            End If
            Return blnExe
        End Function

        Private Sub SetInit()
            ' Starts at 4.7, the version any save writes unless loading changes it.
            m_verCurrent = New Version(CLAIM_WORD_INFO_CURRENT_VERSION_MAJOR, CLAIM_WORD_INFO_CURRENT_VERSION_MINOR)

            CreateEmptyClaimWordsInfoTables()
        End Sub

        '!--------------------------------------------------------------------------------------------------------------------
        '!  機能       : 請求項用語辞書として使用するDataTableを作成する
        '!--------------------------------------------------------------------------------------------------------------------
        Private Sub CreateEmptyClaimWordsInfoTables()
            ' All columns are String typed, including the two alert thresholds, which the Limit
            ' properties convert to and from Integer.
            m_dtExcept = New DataTable
            m_dtExcept.TableName = TABLE_EXCEPT_WORDS
            m_dtExcept.Columns.Add(KEY_USE, GetType(String))
            m_dtExcept.Columns.Add(KEY_WORD, GetType(String))
            m_dtExcept.Columns.Add(KEY_EXCEPT_TYPE, GetType(String))
            m_dtExcept.AcceptChanges()

            m_dtAccept = New DataTable
            m_dtAccept.TableName = TABLE_ACCEPT_WORDS
            m_dtAccept.Columns.Add(KEY_WORD, GetType(String))
            m_dtAccept.AcceptChanges()

            m_dtUnit = New DataTable
            m_dtUnit.TableName = TABLE_UNIT
            m_dtUnit.Columns.Add(KEY_WORD, GetType(String))
            m_dtUnit.AcceptChanges()

            m_dtChemSign = New DataTable
            m_dtChemSign.TableName = TABLE_CHEM_SIGN
            m_dtChemSign.Columns.Add(KEY_WORD, GetType(String))
            m_dtChemSign.AcceptChanges()

            m_dtAlertInfo = New DataTable
            m_dtAlertInfo.TableName = TABLE_ALERT_INFO
            m_dtAlertInfo.Columns.Add(KEY_LEVEL_E_RATIO_LIMIT, GetType(String))
            m_dtAlertInfo.Columns.Add(KEY_LEVEL_W_RATIO_LIMIT, GetType(String))
            AddInitAlertInfo()
            m_dtAlertInfo.AcceptChanges()
        End Sub

    End Class
End Class

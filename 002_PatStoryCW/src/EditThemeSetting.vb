''' <summary>
''' 手法設定クラス
''' </summary>
''' <remarks></remarks>
Public Class EditThemeSetting

    ''' <summary>
    ''' Fallback value for CurrentID. GetCurrentTheme treats CurrentID as a position in the theme
    ''' list, so 0 means the first theme.
    ''' </summary>
    Public Const DEFAULT_ID As Integer = 0
    ''' <summary>
    ''' Name given to the DataSet that SaveXml writes, so it becomes the root element of the saved
    ''' XML.
    ''' </summary>
    Private Const DATASET_NAME As String = "EditTheme"

    ''' <summary>
    ''' Display name of the built-in theme that the parameterless EditTheme constructor creates.
    ''' </summary>
    Private Const DEFAULT_NAME As String = "（既定）"

    ''' <summary>
    ''' Default fixed phrases and separators used only by the parameterless EditTheme constructor to
    ''' fill the OUTLINE, SUMMARY, FIELD, BACKGROUND and FORM items.
    ''' </summary>
    Private Const DEFAULT_START_TEXT As String = "本发明的目的在于提供"
    Private Const DEFAULT_START_TEXT2 As String = "下面将结合附图，对本申请中的技术方案进行描述。"
    Private Const DEFAULT_START_TEXT3 As String = "应当理解，此处所描述的实施例仅仅是本发明一部分实施例，而不是全部的实施例，并不用于限定本发明。"
    Private Const DEFAULT_START_TEXT4 As String = "本揭示提供一种"
    Private Const DEFAULT_START_TEXT5 As String = "本发明涉及[ ＠ ＠ ]技术领域，特别涉及一种"
    Private Const DEFAULT_START_TEXT6 As String = "在传统[ ＠ ＠ ]中,相当重要的议题。"
    Private Const DEFAULT_START_TEXT7 As String = "因此，有必要提供"
    Private Const DEFAULT_START_TEXT8 As String = "以解决上述问题。"
    Private Const DEFAULT_FURTHER_TEXT As String = "在一些实施例中，"
    Private Const DEFAULT_FURTHER_TEXT2 As String = "在一个可选的实施例中，"
    Private Const DEFAULT_END_TEXT As String = ",可以解决显示不均的问题。"
    Private Const DEFAULT_COMMA As String = ","

    ''' <summary>
    ''' Table names shared by the constructor (reading) and SaveXml (writing), so the file layout
    ''' stays the same in both directions.
    ''' </summary>
    Private Const TABLE_VERSION As String = "VERSION"
    Private Const TABLE_THEME As String = "THEME"
    Private Const TABLE_ITEM As String = "ITEM"
    Private Const TABLE_PART As String = "PART"

    ''' <summary>
    ''' Column names. THEME rows are keyed by ID, ITEM rows by ID plus ITEM_ID, and PART rows by ID,
    ''' ITEM_ID, LIST_TYPE and INDEX.
    ''' </summary>
    Private Const KEY_VERSION_MAJOR As String = "MAJOR"
    Private Const KEY_VERSION_MINOR As String = "MINOR"
    Private Const KEY_ID As String = "ID"
    Private Const KEY_NAME As String = "NAME"
    Private Const KEY_ITEM_ID As String = "ITEM_ID"
    Private Const KEY_NEED_DEPEND As String = "NEED_DEPEND"
    Private Const KEY_LIST_TYPE As String = "LIST_TYPE"
    Private Const KEY_PART_TYPE As String = "PART_TYPE"
    Private Const KEY_FIXED_PHRASE As String = "FIXED_PHRASE"
    Private Const KEY_INDEX As String = "INDEX"

    '↓↓2010.09.09 version1での旧列名（改良のため撤廃）
    Private Const TABLE_DATA_V1 As String = "DATA"

    ''' <summary>
    ''' Columns of the single-table layout used by files older than 2.0, read only by Conv_Ver1.
    ''' START_CLAIM_TO_FORM may be absent and is checked before use.
    ''' </summary>
    Private Const KEY_START_CLAIM_TO_OUTLINE_V1 As String = "START_CLAIM_TO_OUTLINE"
    Private Const KEY_END_CLAIM_TO_OUTLINE_V1 As String = "END_CLAIM_TO_OUTLINE"
    Private Const KEY_START_CLAIM_TO_FORM_V1 As String = "START_CLAIM_TO_FORM"
    '↑↑2010.09.09 version1での旧列名（改良のため撤廃）

    ''' <summary>
    ''' 現在作成可能なXMLのバージョン・メジャー版数．
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CURRENT_VERSION_MAJOR As Integer = 3

    ''' <summary>
    ''' 現在作成可能なXMLのバージョン・マイナー版数．
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CURRENT_VERSION_MINOR As Integer = 0

    ''' <summary>手法リスト.(v1:1個のみ(v2.0:1以上))</summary>
    ''' <remarks></remarks>
    Private m_lstTheme As New List(Of EditTheme)

    ''' <summary>
    ''' Starts True and is cleared only by the constructor's Catch block. A failed load still leaves
    ''' one default theme in the list.
    ''' </summary>
    Private m_blnAvailable As Boolean = True

    ''' <summary>
    ''' 現在生きている手法のID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentID As Integer = DEFAULT_ID

    ''' <summary>ファイルバージョン</summary>
    Private m_verFile As System.Version = Nothing

    ''' <summary>このプログラムが読み込めるバージョン</summary>
    Private m_ver As System.Version = Nothing

    ''' <summary>
    ''' このファイルを読み込んで，現在使えるバージョンになっているか．
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>バージョンが現在のメジャー版数より大きい値ならFalse.</remarks>
    Public ReadOnly Property Version() As System.Version
        Get
            ' Always the version this code writes (CURRENT_VERSION_MAJOR.CURRENT_VERSION_MINOR),
            ' set at the start of the constructor. SaveXml compares it against FileVersion.
            Return m_ver
        End Get
    End Property

    ''' <summary>
    ''' このファイルのバージョン
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FileVersion() As System.Version
        Get
            ' Version read from the VERSION table of the loaded data. It stays Nothing if loading
            ' failed before that table was read.
            Return m_verFile
        End Get
    End Property

    ''' <summary>
    ''' 手法設定のリスト．
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ThemeList() As List(Of EditTheme)
        Get
            ' Returns the live list, not a copy. EditThemeSetting.Copy relies on this by clearing
            ' and refilling the list of a fresh instance.
            Return m_lstTheme
        End Get
    End Property

    ''' <summary>
    ''' データセットの生成に成功したか.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Available() As Boolean
        Get
            Return m_blnAvailable
        End Get
    End Property

    ''' <summary>
    ''' Path used both as the load source and as the SaveXml target. It is empty when the embedded
    ''' default data was loaded.
    ''' </summary>
    Private _FileName As String = ""
    ''' <summary>
    ''' 設定設定ファイル．Verion<=1でのみ使われる．
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="strXML"></param>
    ''' <param name="intCurrentID"></param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal strXML As String = "", Optional ByVal intCurrentID As Integer = DEFAULT_ID)
        ' Everything runs inside Try. Any exception (missing table, Rows(0) on an empty VERSION
        ' table, a bad cast) ends the load with Available False, and the Finally block still
        ' guarantees at least one theme.
        m_verFile = Nothing
        m_ver = Nothing
        Me.FileName = ""

        ' Set before anything can throw, so Version is valid even when loading fails.
        m_ver = New Version(CURRENT_VERSION_MAJOR, CURRENT_VERSION_MINOR)

        Try
            Dim dbXML As New DataSet

            ''データ取得
            If strXML <> "" AndAlso System.IO.File.Exists(strXML) Then
                'ファイルがある時
                Me.FileName = strXML
                ' ReadSchema applies the inline schema written by SaveXml, so columns come back
                ' typed (Integer, Boolean, String) rather than as plain text.
                dbXML.ReadXml(strXML, XmlReadMode.ReadSchema)
            Else
                'ファイルがない時
                Me.FileName = ""

                ' With no usable file, the resource text NewDB is turned into UTF-8 bytes and read
                ' through a MemoryStream, so it goes through the same ReadXml path as a file.
                Dim encMine As System.Text.Encoding = System.Text.Encoding.UTF8
                Dim byt() As Byte = encMine.GetBytes(My.Resources.NewDB)

                Dim stmData As New System.IO.MemoryStream(byt)

                dbXML.ReadXml(stmData, XmlReadMode.ReadSchema)
            End If

            ''version情報を取得
            Dim dtbVersion As DataTable = dbXML.Tables(TABLE_VERSION)
            ' Only the first VERSION row is used. If the table or the row is missing, the
            ' exception is caught and the load is marked unavailable.
            Dim rowVersion As DataRow = dtbVersion.Rows(0)
            Dim int_version_major As Integer = CInt(rowVersion.Item(KEY_VERSION_MAJOR))
            Dim int_version_minor As Integer = CInt(rowVersion.Item(KEY_VERSION_MINOR))
            m_verFile = New Version(int_version_major, int_version_minor)

            ' Anything below 2.0 has the old single DATA table. Conv_Ver1 rebuilds themes from it,
            ' and the early Return skips the CurrentID assignment, although Finally still runs.
            If m_verFile < New Version(2, 0) Then
                Conv_Ver1(dbXML)
                Return 'これ以上は干渉しない
            End If

            Dim dtbTheme As DataTable = dbXML.Tables(TABLE_THEME)
            Dim dtbItem As DataTable = dbXML.Tables(TABLE_ITEM)
            Dim dtbPart As DataTable = dbXML.Tables(TABLE_PART)

            ' Themes are added in ID order, so a theme's position in m_lstTheme follows its ID
            ' order, not necessarily its ID value.
            Dim ordEtb = From row As DataRow
                      In dtbTheme.Rows
                      Order By row.Item(KEY_ID)

            For Each rowTheme As DataRow In ordEtb
                Dim strThemeID As String = CStr(rowTheme.Item(KEY_ID))

                ' Concatenating with "" gives a String even when NAME is DBNull, so a missing name
                ' becomes an empty name instead of a cast error.
                Dim strThemeName As String = "" & rowTheme.Item(KEY_NAME)

                Dim objTheme As New EditTheme(CInt(strThemeID), strThemeName)
                m_lstTheme.Add(objTheme)

                ' ITEM rows are matched to the theme by comparing the ID column value with the
                ' theme ID's string form, so only that theme's items are attached.
                For Each rowItem As DataRow In (From row As DataRow
                                                In dtbItem.Rows
                                                Where row.Item(KEY_ID) = strThemeID)
                    Dim strItemID As String = "" & rowItem.Item(KEY_ITEM_ID)
                    Dim blnNeedDepend As Boolean = CBool(rowItem.Item(KEY_NEED_DEPEND))

                    ' The EditTheme indexer creates and registers a new RefClaimInfo when the item
                    ' ID is not yet present, so each ITEM row produces an entry.
                    Dim objRefInfo As RefClaimInfo = objTheme(strItemID)
                    objRefInfo.NeedDependent = blnNeedDepend

                    ' PART rows for this theme and item are sorted by INDEX, which SaveXml numbers
                    ' from 0 within each list, so the original part order is restored.
                    For Each rowPart As DataRow In (From row As DataRow
                                                    In dtbPart.Rows
                                                    Where row.Item(KEY_ID) = strThemeID AndAlso row.Item(KEY_ITEM_ID) = strItemID
                                                    Order By row.Item(KEY_INDEX))
                        Dim lstPart As List(Of SentencePart) = Nothing
                        ' Value 0 goes to the independent list. Every other LIST_TYPE value, not
                        ' just Depend, lands in the dependent list.
                        Select Case CType(rowPart.Item(KEY_LIST_TYPE), LIST_TYPE)
                            Case LIST_TYPE.Independ
                                lstPart = objRefInfo.IndepPartList
                            Case Else
                                lstPart = objRefInfo.DepPartList
                        End Select

                        ' A missing FIXED_PHRASE becomes "". The SentencePart constructor also
                        ' discards the phrase for any part type other than FixedPhrase.
                        Dim objPart As New SentencePart(CType(rowPart.Item(KEY_PART_TYPE), SentencePart.PART_TYPE), "" & rowPart.Item(KEY_FIXED_PHRASE))

                        lstPart.Add(objPart)

                    Next
                Next
            Next

            ' Reached only on a successful 2.0+ load. GetCurrentTheme range-checks this value
            ' later, so an out-of-range ID is tolerated here.
            Me.CurrentID = intCurrentID

        Catch ex As Exception
            m_blnAvailable = False
        Finally
            ' Guarantees that GetCurrentTheme always has at least index 0 to return, whatever
            ' happened during loading.
            If m_lstTheme.Count = 0 Then
                m_lstTheme.Add(New EditTheme())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 複製を作成する．
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Copy() As EditThemeSetting
        ' The parameterless constructor loads the embedded default data, so its theme list is
        ' cleared before the deep copies are added. Available on the copy reflects that default
        ' load, not this instance.
        Dim objCopy As New EditThemeSetting
        objCopy.FileName = Me.FileName
        Dim lstThemeCopy As List(Of EditTheme) = objCopy.ThemeList
        lstThemeCopy.Clear()
        ' Each EditTheme.Copy builds new RefClaimInfo and SentencePart objects, so editing the
        ' copy never changes this instance.
        lstThemeCopy.AddRange((From c As EditTheme In Me.ThemeList
                               Select objTheme = c.Copy()))
        '上のは深コピー（オブジェクト同士は別物）
        objCopy.CurrentID = Me.CurrentID

        Return objCopy
    End Function

    ''' <summary>
    ''' ユーザーが選択した手法
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrentTheme() As EditTheme
        ' CurrentID is used as a list position. Example: with 3 themes and CurrentID 5, it is
        ' reset to 0 and the first theme is returned. The reset is stored, so later reads see 0.
        If CurrentID < 0 OrElse CurrentID >= m_lstTheme.Count Then
            CurrentID = DEFAULT_ID
            '失敗した場合
        End If

        Return m_lstTheme(CurrentID)
    End Function

    ''' <summary>
    ''' 新しい形のコンテンツの設定を保存．
    ''' 同じxmlファイルから読み込んでいる場合は上書き．
    ''' </summary>
    ''' <param name="strXML">別の名前で保存する場合<br/>
    ''' ※バージョン1のデータは保存における仕様上，空白不可</param>
    ''' <remarks></remarks>
    Public Function SaveXml(Optional ByVal strXML As String = "") As String
        ' An empty argument keeps the existing FileName. A non-empty one changes the path for this
        ' and later saves.
        If strXML <> "" Then
            Me.FileName = strXML
        End If

        ' Loads whatever currently sits at the target path only to learn its version. When no file
        ' exists there, the embedded default data is loaded instead.
        Dim new_theme_setting As New EditThemeSetting(Me.FileName, 0)

        '互換性に問題があったばあい
        Dim version_before_overwrite = new_theme_setting.FileVersion
        ' Refuses to overwrite data written by a newer format and returns a non-empty message. The
        ' caller treats any non-empty return as an error and "" as success. A failed probe leaves
        ' FileVersion as Nothing and lets the save go ahead.
        If version_before_overwrite IsNot Nothing AndAlso version_before_overwrite > Me.Version Then
            Return "无法覆盖新版本的配置文件。" & vbNewLine & "请用别的名字保存，或者将插件更新到最新版本。"
        End If

        Dim dbXML As New DataSet
        dbXML.DataSetName = DATASET_NAME

        'Versionテーブル
        Dim dtbVersion As New DataTable()
        ' Each table is built standalone with explicit column types and then merged into dbXML.
        ' WriteSchema stores those types, which the constructor's ReadSchema needs in order to
        ' read the file back with the same types.
        dtbVersion.TableName = TABLE_VERSION
        dtbVersion.Columns.Add(KEY_VERSION_MAJOR, GetType(Integer))
        dtbVersion.Columns.Add(KEY_VERSION_MINOR, GetType(Integer))
        dtbVersion.AcceptChanges()

        Dim rowVersion As DataRow = dtbVersion.NewRow()
        rowVersion.Item(KEY_VERSION_MAJOR) = CURRENT_VERSION_MAJOR
        rowVersion.Item(KEY_VERSION_MINOR) = CURRENT_VERSION_MINOR
        dtbVersion.Rows.Add(rowVersion)
        dtbVersion.AcceptChanges()


        dbXML.Merge(dtbVersion)

        Dim dtbTheme As New DataTable()
        dtbTheme.TableName = TABLE_THEME
        dtbTheme.Columns.Add(KEY_ID, GetType(Integer))
        dtbTheme.Columns.Add(KEY_NAME, GetType(String))
        dtbTheme.AcceptChanges()

        Dim dtbItem As New DataTable()
        dtbItem.TableName = TABLE_ITEM
        dtbItem.Columns.Add(KEY_ID, GetType(Integer))
        dtbItem.Columns.Add(KEY_ITEM_ID, GetType(String))
        dtbItem.Columns.Add(KEY_NEED_DEPEND, GetType(Boolean))
        dtbItem.AcceptChanges()

        Dim dtbPart As New DataTable()
        dtbPart.TableName = TABLE_PART
        dtbPart.Columns.Add(KEY_ID, GetType(Integer))
        dtbPart.Columns.Add(KEY_ITEM_ID, GetType(String))
        dtbPart.Columns.Add(KEY_LIST_TYPE, GetType(Integer))
        dtbPart.Columns.Add(KEY_PART_TYPE, GetType(Integer))
        dtbPart.Columns.Add(KEY_FIXED_PHRASE, GetType(String))
        dtbPart.Columns.Add(KEY_INDEX, GetType(Integer))
        dtbPart.AcceptChanges()

        ' Produces one THEME row per theme, one ITEM row per RefClaimDic entry, and one PART row
        ' per SentencePart. ID and ITEM_ID link the rows back together on load.
        For Each objPress As EditTheme In m_lstTheme
            Dim intThemeID As Integer = objPress.ID

            Dim rowTheme As DataRow = dtbTheme.NewRow()
            rowTheme.Item(KEY_ID) = intThemeID
            rowTheme.Item(KEY_NAME) = objPress.Name
            dtbTheme.Rows.Add(rowTheme)

            Dim dicRefClaimInfo As Dictionary(Of String, RefClaimInfo) = objPress.RefClaimDic

            For Each strItemID As String In dicRefClaimInfo.Keys
                Dim objRefInfo As RefClaimInfo = dicRefClaimInfo(strItemID)

                Dim rowItem As DataRow = dtbItem.NewRow
                rowItem.Item(KEY_ID) = intThemeID
                rowItem.Item(KEY_ITEM_ID) = strItemID
                rowItem.Item(KEY_NEED_DEPEND) = objRefInfo.NeedDependent
                dtbItem.Rows.Add(rowItem)

                ' Two passes per item: i = 0 writes IndepPartList as Independ, and i = 1 writes
                ' DepPartList as Depend.
                For i As Integer = 0 To 1
                    Dim typListType As LIST_TYPE = LIST_TYPE.Independ
                    Dim lstPart As List(Of SentencePart) = Nothing
                    If i = 0 Then
                        typListType = LIST_TYPE.Independ
                        lstPart = objRefInfo.IndepPartList
                    Else
                        typListType = LIST_TYPE.Depend
                        lstPart = objRefInfo.DepPartList
                    End If

                    ' INDEX restarts at 0 for each list. Example: three independent parts are
                    ' stored as 0, 1, 2 and two dependent parts as 0, 1, and the loader sorts on
                    ' this value to restore the order.
                    Dim ind As Integer = 0

                    For Each objPart As SentencePart In lstPart
                        Dim rowPart As DataRow = dtbPart.NewRow()

                        rowPart.Item(KEY_ID) = intThemeID
                        rowPart.Item(KEY_ITEM_ID) = strItemID
                        rowPart.Item(KEY_LIST_TYPE) = typListType
                        rowPart.Item(KEY_PART_TYPE) = objPart.PartType
                        rowPart.Item(KEY_FIXED_PHRASE) = objPart.FixedPhrase
                        rowPart.Item(KEY_INDEX) = ind
                        dtbPart.Rows.Add(rowPart)
                        ind += 1
                    Next

                Next
            Next
        Next

        ' Tables are merged after all rows are added. Merge copies the rows into the DataSet under
        ' the table's name.
        dtbTheme.AcceptChanges()
        dbXML.Merge(dtbTheme)

        dtbItem.AcceptChanges()
        dbXML.Merge(dtbItem)

        dtbPart.AcceptChanges()
        dbXML.Merge(dtbPart)

        ' Writes to FileName with the schema inline. If FileName is empty or not writable, the
        ' exception goes to the caller, because this method has no Try.
        dbXML.WriteXml(Me.FileName, XmlWriteMode.WriteSchema)

        Return ""
    End Function

    ''' <summary>
    ''' Versionが1のファイルを上書き保存するとき用．
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <remarks></remarks>
    Private Sub Conv_Ver1(ByVal ds As DataSet)
        ' Puts the built-in default theme first, ahead of the converted themes, so position 0 is
        ' always the default after converting an old file.
        m_lstTheme.Add(New EditTheme())

        Dim dtbData As DataTable = ds.Tables(TABLE_DATA_V1)
        Dim ordVData = From row As DataRow
                      In dtbData.Rows
                      Order By row.Item(KEY_ID)

        ' Each DATA row becomes one theme with OUTLINE, FORM and SUMMARY items built from that
        ' row's start and end phrases.
        For Each rowTheme As DataRow In ordVData

            Dim strThemeID As String = CStr(rowTheme.Item(KEY_ID))
            Dim strThemeName As String = CStr(rowTheme.Item(KEY_NAME))
            Dim strStartClaimToOutline As String = CStr(rowTheme.Item(KEY_START_CLAIM_TO_OUTLINE_V1))
            Dim strEndClaimToOutline As String = CStr(rowTheme.Item(KEY_END_CLAIM_TO_OUTLINE_V1))

            Dim strStartClaimToForm As String = ""
            If dtbData.Columns.Contains(KEY_START_CLAIM_TO_FORM_V1) Then
                strStartClaimToForm = CStr(rowTheme.Item(KEY_START_CLAIM_TO_FORM_V1))
            End If

            Dim objTheme As New EditTheme(CInt(strThemeID), strThemeName)

            ' The indexer creates the item on first access. The dependent list below matches the
            ' independent one but has RefNoDesc inserted between Component and Name.
            Dim objOutline As RefClaimInfo = objTheme("OUTLINE")
            Dim lstIndepOutline As List(Of SentencePart) = objOutline.IndepPartList

            objOutline.NeedDependent = True

            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, strStartClaimToOutline))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, strEndClaimToOutline))

            Dim lstDepOutline As List(Of SentencePart) = objOutline.DepPartList

            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, strStartClaimToOutline))
            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.RefNoDesc))
            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, strEndClaimToOutline))

            Dim objForm As RefClaimInfo = objTheme("FORM")
            Dim lstIndepForm As List(Of SentencePart) = objForm.IndepPartList
            Dim lstDepForm As List(Of SentencePart) = objForm.DepPartList

            objForm.NeedDependent = True

            ' The FORM start phrase is added only when present. The dependent list is copied from
            ' the independent one at this point, so it receives only the start phrase before its
            ' own Component, RefNoDesc and Name parts.
            If strStartClaimToForm <> "" Then
                lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, strStartClaimToForm))

                '配列は深コピー(Valueならば)
                lstDepForm.AddRange((From c As SentencePart In lstIndepForm
                                     Select New SentencePart(c.PartType, c.FixedPhrase)))
            End If

            ' Appended after the copy, so these Component and Name parts appear only in the
            ' independent FORM list.
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.Name))

            lstDepForm.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            lstDepForm.Add(New SentencePart(SentencePart.PART_TYPE.RefNoDesc))
            lstDepForm.Add(New SentencePart(SentencePart.PART_TYPE.Name))

            Dim objSummary As RefClaimInfo = objTheme("SUMMARY")
            Dim lstIndepSummary As List(Of SentencePart) = objSummary.IndepPartList

            ' SUMMARY gets only an independent list (Component, Name), and NeedDependent is False.
            objSummary.NeedDependent = False
            lstIndepSummary.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            lstIndepSummary.Add(New SentencePart(SentencePart.PART_TYPE.Name))


            Me.m_lstTheme.Add(objTheme)

        Next


    End Sub

    ''' <summary>
    ''' 手法１個分の設定データ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class EditTheme
        ''' <summary>
        ''' Maps item IDs such as "OUTLINE" or "FORM" to their part lists. The indexer adds entries
        ''' on demand.
        ''' </summary>
        Private m_intID As Integer
        Private m_dicRefClaim As New Dictionary(Of String, RefClaimInfo)

        Public ReadOnly Property ID() As Integer
            Get
                Return m_intID
            End Get
        End Property

        Public Property Name As String

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' Starts with an empty item dictionary. Items appear through the indexer, as the loader,
        ''' Conv_Ver1 and Copy all do.
        ''' </summary>
        Public Sub New(ByVal intID As Integer, ByVal strName As String)
            m_intID = intID
            Name = strName
        End Sub

        ''' <summary>
        ''' Built-in theme with ID 0 and five items. OUTLINE and FORM have both independent and
        ''' dependent lists with NeedDependent True, while SUMMARY, FIELD and BACKGROUND have only
        ''' independent lists.
        ''' </summary>
        Public Sub New()
            m_intID = 0
            Name = DEFAULT_NAME

            Dim objOutline As New RefClaimInfo()
            objOutline.NeedDependent = True
            Dim lstIndepOutline As List(Of SentencePart) = objOutline.IndepPartList
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_COMMA))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            lstIndepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_END_TEXT))
            Dim lstDepOutline As List(Of SentencePart) = objOutline.DepPartList
            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_FURTHER_TEXT))
            lstDepOutline.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            m_dicRefClaim.Add("OUTLINE", objOutline)

            Dim objSummary As New RefClaimInfo()
            objSummary.NeedDependent = False
            Dim lstIndepSummary As List(Of SentencePart) = objSummary.IndepPartList
            lstIndepSummary.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT4))
            lstIndepSummary.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            lstIndepSummary.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_COMMA))
            lstIndepSummary.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            m_dicRefClaim.Add("SUMMARY", objSummary)

            Dim objField As New RefClaimInfo()
            objField.NeedDependent = False
            Dim lstIndepField As List(Of SentencePart) = objField.IndepPartList
            lstIndepField.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT5))
            lstIndepField.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            m_dicRefClaim.Add("FIELD", objField)

            Dim objBackground As New RefClaimInfo()
            objBackground.NeedDependent = False
            Dim lstIndepBackground As List(Of SentencePart) = objBackground.IndepPartList
            lstIndepBackground.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT6))
            lstIndepBackground.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT7))
            lstIndepBackground.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            lstIndepBackground.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_COMMA))
            lstIndepBackground.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT8))
            m_dicRefClaim.Add("BACKGROUND", objBackground)

            Dim objForm As New RefClaimInfo()
            objForm.NeedDependent = True
            Dim lstIndepForm As List(Of SentencePart) = objForm.IndepPartList
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT2))
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_START_TEXT3))
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.Name))
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_COMMA))
            lstIndepForm.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            Dim lstDepForm As List(Of SentencePart) = objForm.DepPartList
            lstDepForm.Add(New SentencePart(SentencePart.PART_TYPE.FixedPhrase, DEFAULT_FURTHER_TEXT2))
            lstDepForm.Add(New SentencePart(SentencePart.PART_TYPE.Component))
            m_dicRefClaim.Add("FORM", objForm)
        End Sub

        ''' <summary>
        ''' Live dictionary. SaveXml walks it to write the ITEM and PART rows.
        ''' </summary>
        Public ReadOnly Property RefClaimDic() As Dictionary(Of String, RefClaimInfo)
            Get
                Return m_dicRefClaim
            End Get
        End Property

        ''' <summary>
        ''' Reading an unknown key is not side-effect free: it inserts an empty RefClaimInfo, which
        ''' SaveXml will then write as an ITEM row.
        ''' </summary>
        Default Public Property RefClaimInfo(ByVal strItemID As String) As RefClaimInfo
            Get
                If m_dicRefClaim.ContainsKey(strItemID) Then
                    Return m_dicRefClaim(strItemID)
                Else
                    Dim objNew As New RefClaimInfo()
                    m_dicRefClaim.Add(strItemID, objNew)
                    Return objNew
                End If
            End Get
            Set(ByVal value As RefClaimInfo)
                ' Replaces or adds an entry. Copy uses this setter to attach the freshly built
                ' items.
                If m_dicRefClaim.ContainsKey(strItemID) Then
                    m_dicRefClaim(strItemID) = value
                Else
                    m_dicRefClaim.Add(strItemID, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Deep copy. Each item gets a new RefClaimInfo, and each part is rebuilt from its PartType
        ''' and FixedPhrase, so no lists are shared with the source.
        ''' </summary>
        Public Function Copy() As EditTheme
            Dim objCopy As New EditTheme(ID, Name)

            For Each strItemID As String In m_dicRefClaim.Keys
                Dim objSrc As RefClaimInfo = m_dicRefClaim(strItemID)
                Dim objDst As New RefClaimInfo()
                objDst.NeedDependent = objSrc.NeedDependent

                objDst.IndepPartList.Clear()
                For Each objPart As SentencePart In objSrc.IndepPartList
                    objDst.IndepPartList.Add(New SentencePart(objPart.PartType, objPart.FixedPhrase))
                Next

                objDst.DepPartList.Clear()
                For Each objPart As SentencePart In objSrc.DepPartList
                    objDst.DepPartList.Add(New SentencePart(objPart.PartType, objPart.FixedPhrase))
                Next

                objCopy(strItemID) = objDst
            Next

            Return objCopy
        End Function
    End Class

    ''' <summary>
    ''' 参照請求項一つに対する文文節情報データ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RefClaimInfo
        ''' <summary>
        ''' Two ordered part lists per item, created once and exposed read-only, so callers change
        ''' their contents but never replace them.
        ''' </summary>
        Private m_lstPart_Indep As New List(Of SentencePart)
        Private m_lstPart_Dep As New List(Of SentencePart)

        ''' <summary>
        ''' 独立請求項に変換する場合に従属の設定を使うか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NeedDependent As Boolean = True

        Public Sub New()

        End Sub

        Public ReadOnly Property IndepPartList() As List(Of SentencePart)
            Get
                Return m_lstPart_Indep
            End Get
        End Property

        Public ReadOnly Property DepPartList() As List(Of SentencePart)
            Get
                Return m_lstPart_Dep
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 文節１個分の情報データ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SentencePart
        ''' <summary>
        ''' The numeric values are what SaveXml stores in PART_TYPE and what the loader casts back,
        ''' so reordering or inserting members would change the meaning of saved files.
        ''' </summary>
        Public Enum PART_TYPE
            FixedPhrase = 0 'DB格納用の数字
            Component
            Name
            RefNoDesc
        End Enum

        Private m_typ As PART_TYPE = PART_TYPE.FixedPhrase
        Private m_strFixedPhrase As String = ""

        ''' <summary>
        ''' The phrase is kept only for FixedPhrase. For example, New SentencePart(PART_TYPE.Name,
        ''' "x") ends up with FixedPhrase "".
        ''' </summary>
        Public Sub New(ByVal typPart As PART_TYPE, Optional ByVal strFixedPhrase As String = "")
            m_typ = typPart
            If typPart = PART_TYPE.FixedPhrase Then
                m_strFixedPhrase = strFixedPhrase
            End If
        End Sub

        Public ReadOnly Property PartType() As PART_TYPE
            Get
                Return m_typ
            End Get
        End Property

        Public ReadOnly Property FixedPhrase() As String
            Get
                Return m_strFixedPhrase
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Stored as LIST_TYPE in PART rows. On load, 0 selects IndepPartList and any other value
    ''' selects DepPartList.
    ''' </summary>
    Public Enum LIST_TYPE
        Independ = 0 'DB格納用の数字
        Depend
    End Enum
End Class

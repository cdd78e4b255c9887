''' <summary>
''' ショートカット用情報
''' </summary>
Public Class ShortCutKeyInfo
    ''' <summary>
    ''' The function definition file is read from the base path, while the user's own assignments
    ''' are read from and written to the per-user application path.
    ''' </summary>
    Const SK_INFO_XML As String = "PSW_SKInfo.tmp" 'ショートカット情報XML
    Const SK_USER_SET_XML As String = "SK_Setting.xml" 'ユーザー設定ファイル名
    ''' <summary>
    ''' Used as the DataSet name when the user's settings are saved, so the saved XML root element
    ''' carries this name.
    ''' </summary>
    Const SK_USER_DATASET_NAME As String = "USERS"

    Const SK_TABLE_KEY_CODE As String = "KEY_CODE"
    Const SK_TABLE_FUNC_GROUP As String = "FUNC_GROUP"
    Const SK_TABLE_FUNC_INFO As String = "FUNC_INFO"
    Const SK_TABLE_USER_SET As String = "USER_SET"

    Const SK_KEY_CODE As String = "CODE"
    Const SK_KEY_GROUP_ID As String = "GROUP_ID"
    Const SK_KEY_ID As String = "ID"
    Const SK_KEY_TARGET_USER As String = "TARGET_USER"
    Const SK_KEY_DEFAULT_KEY As String = "DEFAULT_KEY"
    Const SK_KEY_NAME As String = "NAME"

    Public Const FUNC_EDIT_DOCINFO_SETUP As String = "EditDocInfoSetUp"
    Public Const FUNC_ALL_EXEC As String = "AllExec"
    Public Const FUNC_REF_CLAIM_TO_TITLE_ETC As String = "RefClaimToTitleEtc"
    Public Const FUNC_REF_CLAIM_TO_OUTLINE As String = "RefClaimToOutline"
    Public Const FUNC_REF_CLAIM_TO_FORM As String = "RefClaimToForm"
    Public Const FUNC_REF_DOC_TO_SIGN As String = "RefDocToSign"
    Public Const FUNC_REF_FORM_TO_FIG As String = "RefFormToFig"
    Public Const FUNC_RESET_PARAGRAPHNO_ASSIGNED As String = "ResetParagraphNo_Assigned"
    Public Const FUNC_RESET_PARAGRAPHNO_AUTO As String = "ResetParagraphNo_Auto"
    Public Const FUNC_REF_SUBJECT_CLAIM_TO_SUMMARY As String = "RefSubject_ClaimToSummary"
    Public Const FUNC_INSERT_CLAIMNO_AFTER_IN_CARET As String = "InsertClaimNo_AfterInCaret"
    Public Const FUNC_INSERT_CLAIMNO_LAST As String = "InsertClaimNo_Last"
    Public Const FUNC_RESET_CLAIMNO As String = "ResetClaimNo"
    Public Const FUNC_CLAIMUP As String = "subClaimUp"
    Public Const FUNC_INSERT_ABOVE_WORD As String = "InsertAboveWord"
    Public Const FUNC_INSERT_SIGN_BY_NAME_SELECTED_RANGE As String = "InsertSignByName_SelectedRange"
    Public Const FUNC_INSERT_NAME_BY_SIGN_SELECTED_RANGE As String = "InsertNameBySign_SelectedRange"
    Public Const FUNC_START_R As String = "StartR"
    Public Const FUNC_INSERT_NAME_BY_ENTERED_CHAR As String = "InsertNameByEnteredChar"
    Public Const FUNC_SETUP_DB As String = "SetUpDB"
    Public Const FUNC_IMPORT_SPEC_DATA As String = "ImportSpecData"
    Public Const FUNC_SEARCH_SPEC_DATA As String = "SearchSpecData"
    Public Const FUNC_SEARCH_TERM_ETC As String = "SearchTermEtc"
    Public Const FUNC_CONFIG_SAMPLE_WORD As String = "ConfigSampleWord"
    Public Const FUNC_INSERT_IMAGE As String = "InsertImage"
    Public Const FUNC_CHECK_CLAIM As String = "subCheckClaim"
    Public Const FUNC_HELP As String = "Help"
    Public Const FUNC_ABOUT As String = "About"
    Public Const FUNC_SET_SHORT_CUT As String = "SetShortCut"

    ''' <summary>
    ''' 各機能毎の適用対象者
    ''' </summary>
    <Flags()>
    Public Enum TARGET_USER
        ''' <summary>
        ''' A function whose target value is 0 is enabled for every caller in GetFuncInfoList,
        ''' whatever flags the caller passes.
        ''' </summary>
        Any = 0  '全ユーザー適用
        ALL = &H1 '全体
        NEX = &H2 '権利化
    End Enum

    ''' <summary>
    ''' 各機能毎の情報
    ''' </summary>
    Public Class FuncInfo
        ''' <summary>
        ''' A function as shown to the caller, with Enabled already worked out for one user type by
        ''' GetFuncInfoList.
        ''' </summary>
        Public Property FuncID As String
        Public Property FuncName As String
        Public Property Enabled As Boolean
        Public Sub New(strFuncID As String, strFuncName As String, blnEnabled As Boolean)
            Me.FuncID = strFuncID
            Me.FuncName = strFuncName
            Me.Enabled = blnEnabled
        End Sub
    End Class

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        Dim dsWork As DataSet
        Dim dtFuncGroup As DataTable
        Dim dtKeyName As DataTable
        Dim strGroupID As String
        Dim strGroupName As String

        '全てのキーコード名称取得
        Dim strKeyCodeName As String = ""
        dsWork = New DataSet()
        ' ReadSchema takes column types from the schema stored in the file, and the KEY_CODE,
        ' FUNC_GROUP and FUNC_INFO tables read below must all be present in it.
        dsWork.ReadXml(IO.Path.Combine(clsUtil_CW.GetBasePath(), SK_INFO_XML), XmlReadMode.ReadSchema)

        'キーコード名称定義をセット
        dtKeyName = dsWork.Tables(SK_TABLE_KEY_CODE)
        For Each r As DataRow In dtKeyName.Rows
            Dim myKey As Keys = CType(CInt(r(SK_KEY_CODE)), Keys)
            Dim myName As String = "" & r(SK_KEY_NAME)
            ' If a key code appears more than once, only the first name read is kept.
            If Not m_dicKeyName.ContainsKey(myKey) Then m_dicKeyName.Add(myKey, myName)
        Next r

        '機能グループデータセット
        dtFuncGroup = dsWork.Tables(SK_TABLE_FUNC_GROUP)
        For Each r As DataRow In dtFuncGroup.Rows
            strGroupID = "" & r(SK_KEY_GROUP_ID)
            strGroupName = "" & r(SK_KEY_NAME)
            ' Groups are kept in file row order, which is the order GroupList hands them out.
            m_lstGroup.Add(New KeyValuePair(Of String, String)(strGroupID, strGroupName))
        Next r

        '全ての機能情報保持
        m_dtFuncInfo = dsWork.Tables(SK_TABLE_FUNC_INFO)

        'デフォルトセット 
        Dim blnExistsUserSetting As Boolean = False
        m_strUserXML = IO.Path.Combine(clsUtil_CW.GetAppUserPath(""), SK_USER_SET_XML)
        ' When the user file exists it replaces the defaults entirely; defaults are used only if
        ' there is no file or reading it fails.
        If IO.File.Exists(m_strUserXML) Then
            Try
                Dim ds As New DataSet
                ds.ReadXml(m_strUserXML, XmlReadMode.ReadSchema)

                Dim dstUser As DataTable = ds.Tables(SK_TABLE_USER_SET)
                For Each r As DataRow In dstUser.Rows
                    Dim myID As String = CStr(r(SK_KEY_ID))
                    Dim myKey As Keys = CType(CInt(r(SK_KEY_CODE)), Keys)
                    m_lstUserKey.Add(New KeyValuePair(Of String, Keys)(myID, myKey))
                Next r
                ' The flag is set only after every row is read, so any exception while reading
                ' leaves it False and the defaults below are applied.
                blnExistsUserSetting = True
            Catch ex As Exception
            End Try
        End If

        '初期値セット
        If Not blnExistsUserSetting Then
            For Each r As DataRow In m_dtFuncInfo.Rows
                ' Only a positive default key code gives a function a starting shortcut; rows that
                ' come out as zero or less get none.
                Dim intDef As Integer = CInt(clsUtil_CW.NullToZero(r(SK_KEY_DEFAULT_KEY)))
                If intDef > 0 Then
                    Dim strFuncID As String = CStr(r(SK_KEY_ID))
                    m_lstUserKey.Add(New KeyValuePair(Of String, Keys)(strFuncID, CType(intDef, Keys)))
                End If
            Next r
        End If
    End Sub

    ''' <summary>
    ''' 機能グループリスト取得
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GroupList() As List(Of KeyValuePair(Of String, String))
        Get
            Return m_lstGroup
        End Get
    End Property
    Private m_lstGroup As New List(Of KeyValuePair(Of String, String))

    ''' <summary>
    ''' 設定済キーリスト取得
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property UserKeyList() As List(Of KeyValuePair(Of String, Keys))
        Get
            ' The live list is returned, so callers that change it change what GetFuncIDByKey
            ' finds and what SaveUserKeyXML writes.
            Return m_lstUserKey
        End Get
    End Property
    Private m_lstUserKey As New List(Of KeyValuePair(Of String, Keys))

    ''' <summary>
    ''' キーコード名称情報
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property KeyNameDic() As Dictionary(Of Keys, String)
        Get
            ' Maps key codes to display names from the KEY_CODE table, filled once in the
            ' constructor.
            Return m_dicKeyName
        End Get
    End Property
    Private m_dicKeyName As New Dictionary(Of Keys, String)

    ''' <summary>
    ''' 指定機能グループ機能リスト取得
    ''' </summary>
    ''' <param name="strGroupID">機能グループID</param>
    ''' <returns>機能リスト</returns>
    Public Function GetFuncInfoList(strGroupID As String, usr As TARGET_USER) As List(Of FuncInfo)
        Dim lst As New List(Of FuncInfo)
        'ユーザー対象チェック
        For Each r As DataRow In (From r1 As DataRow In (
            From r2 In m_dtFuncInfo.Rows Select DirectCast(r2, DataRow))
            Where ("" & r1(SK_KEY_GROUP_ID)) = strGroupID)
            ' Functions are returned in the row order of the FUNC_INFO table for the requested
            ' group; an unknown group gives an empty list.
            Dim strFuncID As String = "" & r(SK_KEY_ID)
            Dim strFuncName As String = "" & r(SK_KEY_NAME)
            Dim intTarget As Integer = CInt(r(SK_KEY_TARGET_USER))
            ' The function is enabled when its target is 0 or shares a bit with usr; for example
            ' target 2 with usr = ALL (1) gives 2 And 1 = 0, disabled, while usr = ALL Or NEX (3)
            ' gives 2 And 3 = 2, enabled.
            Dim blnEn As Boolean = If(intTarget = 0 OrElse (intTarget And usr) > 0, True, False)
            lst.Add(New FuncInfo(strFuncID, strFuncName, blnEn))
        Next r
        Return lst
    End Function
    Private m_dtFuncInfo As DataTable

    ''' <summary>
    ''' ユーザーが設定済のキーを取得
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUserSetKeys() As Keys()
        ' The keys come back in list order, one per assignment, so the same key appears as often
        ' as it is assigned.
        Return (From x As KeyValuePair(Of String, Keys) In m_lstUserKey _
                Select x.Value).ToArray
    End Function

    ''' <summary>
    ''' キーからショートカットの実行するIDを取得
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <returns></returns>
    Public Function GetFuncIDByKey(key As Keys) As String
        ' Only the first assignment with a matching key is used; a key with no assignment returns
        ' Nothing.
        Dim i As Integer = m_lstUserKey.FindIndex(Function(x) _
            x.Value = key)
        If i < 0 Then Return Nothing
        Return m_lstUserKey(i).Key
    End Function

    ''' <summary>
    ''' ユーザーによるショートカットキー設定をXMLに保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveUserKeyXML()

        Dim dt As New DataTable
        dt.TableName = SK_TABLE_USER_SET
        dt.Columns.Add(SK_KEY_ID, GetType(String))
        dt.Columns.Add(SK_KEY_CODE, GetType(Integer))

        For Each kv As KeyValuePair(Of String, Keys) In m_lstUserKey
            Dim r As DataRow = dt.NewRow
            r(SK_KEY_ID) = kv.Key
            r(SK_KEY_CODE) = CInt(kv.Value)
            dt.Rows.Add(r)
        Next kv
        ' Rows are committed so the written XML holds plain current data rather than pending
        ' additions.
        dt.AcceptChanges()

        Dim ds As New DataSet
        ds.DataSetName = SK_USER_DATASET_NAME
        ds.Merge(dt)
        ' The schema is written so that the constructor's ReadSchema read brings CODE back as
        ' Integer; the file at the path fixed in the constructor is overwritten each time.
        ds.WriteXml(m_strUserXML, XmlWriteMode.WriteSchema)
    End Sub
    Private m_strUserXML As String = Nothing

End Class

' Opens, checks and upgrades the password-protected term database files, and writes specification
' example data into them. DBConnect is the entry point. It resolves a path, asking the user
' through a dialog when none is given, then runs CheckDBVersion to bring an older file up to
' format 1.10, then opens the connection. IsAvailableTermDataBase and CompactDB are built on
' DBConnect. CheckDBVersion reads the stored version from M_PARAMS and applies upgrade steps in
' order; files older than 1.5 are rebuilt from the template returned by GetSystemTermDBName. The
' Add* helpers insert headers, sentences, images, applicants and inventors through a connection
' the caller has already opened, and DRALARATermDB keeps the database path in the current user's
' registry.
Imports System.Text

Imports System.Text.RegularExpressions
Imports Microsoft.Win32


Partial Public Class clsPatStory_DBCommon_CW

    '-----------------------------------------------------------------------------
    '   定数
    '-----------------------------------------------------------------------------

    Public Const DB_NAME_SPEC_TERM As String = "说明书例文和用语数据库"
    ''' <summary>
    ''' These display names go into the "not registered" notice in DBConnect, which picks one of
    ''' them by the application's product name.
    ''' </summary>
    Public Const DB_NAME_THESAURUS As String = "词库数据库"

    '本プログラムで扱う MDB ファイルを指定するダイアログ用フィルタ
    Public Const FILE_DIALOG_FILTER_DATABASE As String = "dbfファイル(*.dbf)|*.dbf"

    '用語データベース コピー用一時ファイル名
    Public Const TERM_DB_TEMP As String = "PatStory.tmp"
    Public Const TERM_DB_BACKUP_EXT As String = ".bak"

    '用語データベース　バージョン

    Private Const PARAM_DB_VERSION_MAJOR As String = "VERSION_MAJOR"
    ''' <summary>
    ''' Together with VERSION_MAJOR above, names the columns of M_PARAMS that hold the stored format
    ''' version; CheckDBVersion turns the first row into a System.Version.
    ''' </summary>
    Private Const PARAM_DB_VERSION_MINOR As String = "VERSION_MINOR"

    '用語データベース　パスワード
    Private Const PARAM_DB_PWD As String = "YOUR_DB_PASSWORD"


    ''' <summary>
    ''' Table names of the pre-1.5 layout; they are read only through an external-database reference
    ''' while a file older than 1.5 is rebuilt.
    ''' </summary>
    Private Const TERM_DB_TABLE_SUPER_LOW_REGACY As String = "上位／下位语"
    Private Const TERM_DB_TABLE_EXAMPLE_REGACY As String = "测定法等例文"
    Private Const TERM_DB_TABLE_TERM_REGACY As String = "专利技术用语"
    Private Const TERM_DB_TABLE_SPECIFICATION_REGACY As String = "说明书例文"
    Private Const TERM_DB_TABLE_SPEC_HEADER_REGACY As String = "说明书例文页眉"
    Private Const TERM_DB_TABLE_THESAURUS_REGACY As String = "词库"

    ''' <summary>
    ''' Column names of the pre-1.5 tables, grouped below by the table they belong to and used only
    ''' by the migration queries.
    ''' </summary>
    Private Const TERM_DB_KEY_SUPER_REGACY As String = "上位词"
    Private Const TERM_DB_KEY_LOW_REGACY As String = "下位词"
    Private Const TERM_DB_KEY_NOTE_REGACY As String = "备注"
    '例文フォーマットタイトル



    Private Const TERM_DB_KEY_METHOD_REGACY As String = "方法"
    Private Const TERM_DB_KEY_EXAMPLE_REGACY As String = "例文"

    '用語フォーマットタイトル

    Private Const TERM_DB_KEY_TERM_REGACY As String = "用语"
    Private Const TERM_DB_KEY_KANA_REGACY As String = "读"
    Private Const TERM_DB_KEY_MEAN_REGACY As String = "解释"

    '明細書例文フォーマットタイトル

    Private Const TERM_DB_KEY_HEADER_ID_REGACY As String = "页眉 ID"
    Private Const TERM_DB_KEY_SOURCE_REGACY As String = "来源"
    Private Const TERM_DB_KEY_DOC_NO_REGACY As String = "公报号"
    Private Const TERM_DB_KEY_PATENT_NAME_REGACY As String = "发明／实用新型的名称"
    Private Const TERM_DB_KEY_FORM_KEY_REGACY As String = "界面按钮"
    Private Const TERM_DB_KEY_PARAGRAPH_REGACY As String = "段落号"
    Private Const TERM_DB_KEY_SENTENCE_REGACY As String = "句子号"

    'ユーザー区分
    Private Const TERM_DB_KEY_ID_REGACY As String = "ID"
    ''' <summary>
    ''' The user-division and delete-flag columns exist in all three old word tables, and they
    ''' decide which old rows are copied into the rebuilt file or removed from it.
    ''' </summary>
    Private Const TERM_DB_KEY_USER_DIV_REGACY As String = "用户区分"
    Private Const TERM_DB_KEY_DELETE_FLAG_REGACY As String = "删除标识"

    '類語
    Private Const TERM_DB_KEY_GROUP_REGACY As String = "组"
    Private Const TERM_DB_KEY_WORD_REGACY As String = "语句"

    Public Enum IMAGE_DOC_TYPE As Integer
        Figure = 0
        Specification = 1
        Claim = 2
        Summary = 3
    End Enum




    '-------------------------------------------------------
    '   モジュール変数（共通）
    '-------------------------------------------------------

    '用語データベース変更フラグ
    '※単一プロセスでのみに対応。複数プロセスで作業をしても共通化しない


    Private Shared m_blnModifyTermDB As Boolean = False

    '-----------------------------------------------------------------------------
    '   用語データベース変更フラグ
    '       単一プロセスでのみに対応。複数プロセスで作業をしても共通化しない
    '-----------------------------------------------------------------------------

    Public Shared Property IsModifyTermDB() As Boolean
        Get
            Return m_blnModifyTermDB
        End Get
        Set(ByVal value As Boolean)
            ' Setting this to True is the only thing that lets a later CompactDB call do any work;
            ' the flag is Shared, so one setting covers every caller in the process.
            m_blnModifyTermDB = value
        End Set
    End Property

    '-----------------------------------------------------------------------------
    '   正規の用語データベースであることを確認する
    '
    '   戻り値　True：正常  False：異常
    '-----------------------------------------------------------------------------

    Public Shared Function IsAvailableTermDataBase(strFile As String,
                                                   Optional wOwner As IWin32Window = Nothing,
                                                   Optional blnIgnoreNotFound As Boolean = False) As Boolean

        ' Returns True only when DBConnect hands back a connection, which is then closed in
        ' Finally. Because DBConnect runs CheckDBVersion first, checking an older file also
        ' upgrades it in place.
        Dim objDB As clsDB_MDB_CW = Nothing

        Try

            ' Opened read-only. An empty path may open the file-selection dialog unless
            ' blnIgnoreNotFound is True, in which case an empty path or a missing file simply
            ' yields False.
            objDB = DBConnect(strFile, wOwner, True, blnIgnoreNotFound)

            ' DBConnect has already shown its own message for a locked, missing or malformed file
            ' before returning Nothing, so this only turns that result into False.
            If objDB Is Nothing Then
                Return False
            End If

            Return True

        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If

        End Try

    End Function

    '-----------------------------------------------------------------------------
    '   接続
    '-----------------------------------------------------------------------------

    Public Shared Function DBConnect(strFile As String,
                                     wOwner As IWin32Window,
                                     Optional blnReadOnly As Boolean = True,
                                     Optional blnIgnoreNotFound As Boolean = False,
                                     Optional blnShowCreateNewDBMsg As Boolean = True) As clsDB_MDB_CW

        ' Every failure path returns Nothing. Each one shows a message first, except the silent
        ' returns taken when blnIgnoreNotFound is True.
        Dim objDB As New clsDB_MDB_CW
        Dim strDataBaseName As String


        ' Trim makes a path of only spaces count as empty, so it takes the dialog route.
        strFile = Trim(strFile)

        If strFile = "" Then

            '用語データベースメンテナンスのみで作成する

            If blnIgnoreNotFound Then Return Nothing


            ' The not-found handler below retries with this flag set to False. The user then sees
            ' the error message followed directly by the dialog, with no second notice.
            If blnShowCreateNewDBMsg Then

                ' The two listed product names get the thesaurus display name; every other product
                ' gets the specification-and-term name.
                Select Case Application.ProductName
                    Case "PatStory3", "PatStory5"
                        strDataBaseName = DB_NAME_THESAURUS
                    Case Else
                        strDataBaseName = DB_NAME_SPEC_TERM

                End Select

                clsPatStory_Msg_CW.ShowMsg(wOwner,
                                     clsPatStory_Msg_CW.MSG_TYPE.NOTICE,
                                     "数据库未注册",
                                     "还未设定{0} " & vbCrLf & "在任一位置上制作新的数据库文件",
                                     strDataBaseName)

            End If

            ' The dialog starts with no database and blank fields. Cancel ends the attempt with
            ' Nothing; otherwise its DBFile becomes the path to open.
            Using dlg As New dlgTermDBInfo_CW(Nothing, "", "")

                If dlg.ShowDialog(wOwner) = DialogResult.Cancel Then
                    Return Nothing
                End If

                strFile = dlg.DBFile

            End Using

        End If

        Try
            ' The upgrade runs on its own connection before the real one is opened, so the caller
            ' receives a file already at the current format. Any exception thrown during the
            ' upgrade lands in the Catch blocks below.
            CheckDBVersion(strFile, wOwner)

            ' The same password constant is used for every open, compaction and external reference
            ' in this class, so every file handled here must accept it.
            objDB.DBConnect(strFile, PARAM_DB_PWD, blnReadOnly)

        Catch ex As clsPatStory_Exception_CW.MDBNotFoundException

            ' With blnIgnoreNotFound, a missing file is reported only through the Nothing result.
            If blnIgnoreNotFound Then Return Nothing

            clsPatStory_Msg_CW.ShowMsg(wOwner, clsPatStory_Msg_CW.MSG_TYPE.ERR, "文件不存在", ex.Message)
            ' Retries with an empty path, which sends the user straight to the dialog while
            ' keeping the read-only and ignore settings. If the newly chosen file is also missing,
            ' this handler runs again, so the cycle ends only on success, Cancel or a different
            ' error.
            Return DBConnect("", wOwner, blnReadOnly, blnIgnoreNotFound, False)

        Catch ex As clsPatStory_Exception_CW.MDBLockedException

            ' A locked file is reported once and not retried; the caller gets Nothing.
            clsPatStory_Msg_CW.ShowMsg(wOwner, clsPatStory_Msg_CW.MSG_TYPE.ERR, "使用中的文件", ex.Message)
            Return Nothing

        Catch ex As Exception

            ' Any other exception, such as a failed upgrade step or an empty M_PARAMS table, is
            ' shown as a wrong-format message naming the file. The partly opened connection is
            ' closed before Nothing is returned.
            clsPatStory_Msg_CW.ShowMsg(wOwner,
                                clsPatStory_Msg_CW.MSG_TYPE.ERR,
                                "文件格式不正确",
                                "文件格式不正确。" & vbCrLf & "（{0}）",
                                strFile)
            objDB.DBDisConnect()
            Return Nothing

        End Try

        ' The connection is returned open; the caller owns it and must call DBDisConnect, as
        ' IsAvailableTermDataBase does.
        Return objDB

    End Function


    '-------------------------------------------------------
    '   DB ファイルの圧縮
    '-------------------------------------------------------

    Public Shared Sub CompactDB()

        ' Compaction happens only when the shared modify flag is set, the registry holds a path,
        ' and that file passes IsAvailableTermDataBase.
        Dim objDBMng As New clsDB_MDB_CW

        ' With the flag still False, the method returns before reading the registry or touching
        ' any file.
        If Not m_blnModifyTermDB Then
            Return
        End If

        Dim objDRALARA As New DRALARATermDB
        ' The path is read from the registry through DRALARATermDB, which needs
        ' DRALARATermDB.ProductName to have been set so that its registry key is known.
        Dim strLegacyDBName As String = CStr(objDRALARA.DBPath)


        If strLegacyDBName = "" Then
            Return
        End If

        ' Called without an owner window, so any message it raises has no parent form. A failed
        ' check skips compaction without further notice, and a passing check may first have
        ' upgraded the file.
        If Not IsAvailableTermDataBase(strLegacyDBName) Then
            Return
        End If

        Try
            ' The file stays locked for the whole compaction and is unlocked in Finally even if
            ' compaction throws.
            objDBMng.LockMDB(strLegacyDBName, False)

            clsMDBMaint_CW.CompactDatabase(strLegacyDBName, PARAM_DB_PWD)

        Finally
            objDBMng.UnLockMDB()

        End Try

    End Sub


    Public Shared Function GetSystemTermDBName() As String

        ' Path of the template database in the application's base folder. CheckDBVersion copies it
        ' to temporary files, both as the starting point of a rebuild and as the source of
        ' replacement word pairs.
        Return IO.Path.Combine(clsUtil_CW.GetBasePath(), TERM_DB_TEMP)

    End Function


    ''' <summary>
    ''' Upgrades strFile in place to format dv according to the version stored in M_PARAMS. That
    ''' version is read once into dvCurV and used for every later test, so steps never re-read it.
    ''' Example: a 1.6 file skips the rebuild, has its word pairs refreshed and 1.7 written, then
    ''' gets the 1.8 fix, the 1.9 column and the new tables, and ends at 1.10. A 1.10 file only has
    ''' its version read.
    ''' </summary>
    Private Shared Sub CheckDBVersion(strFile As String,
                               wOwner As IWin32Window)

        Dim objDBLegacy As New clsDB_MDB_CW
        Dim drParams As DataRow

        Dim dtParams As DataTable
        Dim dtWordsDiv As DataTable
        Dim dtSpecDiv As DataTable
        Dim strSQL As New StringBuilder
        Dim frmParent As Form = Nothing
        Dim frmWaite As frmWait_CW = Nothing
        Dim intCnt As Integer
        ' Target format. System.Version compares the minor parts as integers, so 1.10 ranks above
        ' 1.9 and 1.7, which every test below relies on.
        Dim dv As New Version(1, 10)
        ' Set only after a full rebuild from the template. It makes the word-pair step write 1.10
        ' directly and keeps the final schema step from running on the rebuilt file.
        Dim blnRebuilt As Boolean = False

        Dim strKey As String
        Dim strWord As String

        'ヘッダ関連
        Dim strSource As String
        ' Holds the previous row's source while 1.2 specification rows are converted; the starting
        ' value differs from real source names, so the first row normally opens header 1.
        Dim strHeaderID As String = "XXXXXXXX"
        Dim strFormKey As String
        Dim strDocNo As String


        Try
            ' This first connection is read-only, which is enough to read the version; later steps
            ' reconnect with write access.
            objDBLegacy.DBConnect(strFile, PARAM_DB_PWD, True)

            'DBのバージョンをチェック


            strSQL.Remove(0, strSQL.Length)
            strSQL.Append(" SELECT")
            strSQL.Append(" " & PARAM_DB_VERSION_MAJOR)
            strSQL.Append("," & PARAM_DB_VERSION_MINOR)
            strSQL.Append(" FROM M_PARAMS")

            dtParams = objDBLegacy.GetDataTable(strSQL.ToString)

            ' M_PARAMS must hold at least one row. An empty table throws here, and DBConnect
            ' reports that as a wrong file format.
            drParams = dtParams.Rows(0)

            Dim dvCurV As New Version(CInt(drParams(PARAM_DB_VERSION_MAJOR)),
                                      CInt(drParams(PARAM_DB_VERSION_MINOR)))


            ' Example: a 1.4 file enters here, then also enters the rebuild for versions below
            ' 1.5, then the word-pair refresh.
            If dvCurV < New Version(1, 7) Then

                ' The wait window appears only when the owner is a Form; with any other owner, or
                ' none, the upgrade runs without visible progress.
                If TypeOf wOwner Is Form Then

                    frmParent = DirectCast(wOwner, Form)

                    frmWaite = New frmWait_CW(frmParent)
                    frmWaite.ShowMsg("转变旧版本的说明书列文以及用语数据库．．．", True)
                    frmWaite.Update()

                    Try
                        ' Repaints the parent so it is not left blank while the long upgrade
                        ' blocks the UI thread; any error from the repaint is ignored.
                        If Not clsUtil_CW.IsFormClosed(frmParent) AndAlso frmParent.Visible Then frmParent.Update()
                    Catch ex As Exception

                    End Try

                End If

                ' Files older than 1.5 are rebuilt. The template is copied to a temporary file,
                ' that copy is opened for writing, and the old file's rows are pulled into it
                ' through an external reference. strFile is overwritten only after the transaction
                ' commits.
                If dvCurV < New Version(1, 5) Then

                    ' This temporary file receives the template copy and serves as the working
                    ' database for the whole rebuild.
                    Dim fTmp As New clsUtil_CW.TempFile("", False)

                    '一時退避ファイルの作成
                    System.IO.File.Copy(GetSystemTermDBName, fTmp.FileName, True)

                    objDBLegacy.DBDisConnect()
                    ' From here the connection points at the template copy; the old file is
                    ' reached only through strMasterDBLegacy.
                    objDBLegacy.DBConnect(fTmp.FileName, PARAM_DB_PWD, False)

                    Dim strMasterDBLegacy As String

                    ' Jet SQL bracket syntax lets a query on one connection name a table in
                    ' another password-protected file, written as [path;pwd=...].table.
                    strMasterDBLegacy = "[" & strFile & ";pwd=" & PARAM_DB_PWD & "]."

                    Try
                        objDBLegacy.BeginTransaction()

                        '上位・下位語

                        strSQL.Remove(0, strSQL.Length)

                        ' Removes template pairs whose upper and lower words both match an old row
                        ' that has user division False and delete flag True, so those pairs are
                        ' absent from the rebuilt file.
                        strSQL.Append(" DELETE FROM T_SUPER_LOW")
                        strSQL.Append(" WHERE ID IN (")
                        ' The nested derived table wraps the join so that the IN list is a plain
                        ' column of IDs from the template table.
                        strSQL.Append(" SELECT " _
                                        & TERM_DB_KEY_ID_REGACY)
                        strSQL.Append(" FROM (")
                        strSQL.Append(" SELECT " _
                                        & " a.WORD_SUPER" _
                                        & ",a.WORD_LOW" _
                                        & ",a.ID")

                        strSQL.Append(" FROM T_SUPER_LOW a")

                        strSQL.Append(" INNER JOIN " & strMasterDBLegacy & TERM_DB_TABLE_SUPER_LOW_REGACY & " b")
                        strSQL.Append(" ON  a.WORD_SUPER = b." & TERM_DB_KEY_SUPER_REGACY)
                        strSQL.Append(" AND a.WORD_LOW = b." & TERM_DB_KEY_LOW_REGACY)

                        strSQL.Append(" WHERE b." & TERM_DB_KEY_USER_DIV_REGACY _
                                        & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                        strSQL.Append(" AND   b." & TERM_DB_KEY_DELETE_FLAG_REGACY _
                                        & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))


                        strSQL.Append("))")


                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                        strSQL.Remove(0, strSQL.Length)

                        ' Copies every old row whose user division is True into the template copy.
                        strSQL.Append(" INSERT INTO T_SUPER_LOW")
                        strSQL.Append(" (USER_DIV")
                        strSQL.Append(" ,WORD_SUPER")
                        strSQL.Append(" ,WORD_LOW")

                        ' The note column is read and written only for files at 1.1 or later; for
                        ' older files it is left out of both column lists.
                        If dvCurV >= New Version(1, 1) Then
                            strSQL.Append(" ,WORD_NOTE")
                        End If

                        strSQL.Append(" ,DELETE_FLG)")
                        strSQL.Append(" SELECT ")
                        strSQL.Append("  " & TERM_DB_KEY_USER_DIV_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_SUPER_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_LOW_REGACY)

                        If dvCurV >= New Version(1, 1) Then
                            strSQL.Append(" ," & TERM_DB_KEY_NOTE_REGACY)
                        End If

                        strSQL.Append(" ," & TERM_DB_KEY_DELETE_FLAG_REGACY)

                        strSQL.Append(" FROM " _
                                      & strMasterDBLegacy & TERM_DB_TABLE_SUPER_LOW_REGACY)
                        strSQL.Append(" WHERE " & TERM_DB_KEY_USER_DIV_REGACY _
                                      & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))

                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                        '例文

                        strSQL.Remove(0, strSQL.Length)

                        ' Same pattern for example sentences, but old and template rows are
                        ' matched on the title alone.
                        strSQL.Append(" DELETE FROM T_EXAMPLE")
                        strSQL.Append(" WHERE ID IN (")
                        strSQL.Append(" SELECT ID")
                        strSQL.Append(" FROM (")
                        strSQL.Append(" SELECT " _
                                        & " a.EX_TITLE" _
                                        & ",a.ID")

                        strSQL.Append(" FROM T_EXAMPLE a")

                        strSQL.Append(" INNER JOIN " & strMasterDBLegacy & TERM_DB_TABLE_EXAMPLE_REGACY & " b")
                        strSQL.Append(" ON  a.EX_TITLE = b." & TERM_DB_KEY_METHOD_REGACY)


                        strSQL.Append(" WHERE b." & TERM_DB_KEY_USER_DIV_REGACY _
                                        & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                        strSQL.Append(" AND   b." & TERM_DB_KEY_DELETE_FLAG_REGACY _
                                        & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))


                        strSQL.Append("))")


                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)


                        strSQL.Remove(0, strSQL.Length)

                        ' Old example rows with user division True are then appended to the
                        ' template copy.
                        strSQL.Append(" INSERT INTO T_EXAMPLE")
                        strSQL.Append(" (USER_DIV")
                        strSQL.Append(" ,EX_TITLE")
                        strSQL.Append(" ,EX_SENTENCE")
                        strSQL.Append(" ,DELETE_FLG)")
                        strSQL.Append(" SELECT ")
                        strSQL.Append("  " & TERM_DB_KEY_USER_DIV_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_METHOD_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_EXAMPLE_REGACY)

                        strSQL.Append(" ," & TERM_DB_KEY_DELETE_FLAG_REGACY)
                        strSQL.Append(" FROM " _
                                      & strMasterDBLegacy & TERM_DB_TABLE_EXAMPLE_REGACY)
                        strSQL.Append(" WHERE " & TERM_DB_KEY_USER_DIV_REGACY _
                                      & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))

                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)


                        '専門用語

                        strSQL.Remove(0, strSQL.Length)

                        ' Terms are matched on the term word only; the following insert copies
                        ' user rows with their reading, meaning and example sentence.
                        strSQL.Append(" DELETE FROM T_TERM")
                        strSQL.Append(" WHERE ID IN (")
                        strSQL.Append(" SELECT ID")
                        strSQL.Append(" FROM (")
                        strSQL.Append(" SELECT " _
                                        & " a.TERM_WORD" _
                                        & ",a.ID")

                        strSQL.Append(" FROM T_TERM a")

                        strSQL.Append(" INNER JOIN " & strMasterDBLegacy & TERM_DB_TABLE_TERM_REGACY & " b")
                        strSQL.Append(" ON  a.TERM_WORD = b." & TERM_DB_KEY_TERM_REGACY)


                        strSQL.Append(" WHERE b." & TERM_DB_KEY_USER_DIV_REGACY _
                                        & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                        strSQL.Append(" AND   b." & TERM_DB_KEY_DELETE_FLAG_REGACY _
                                        & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))


                        strSQL.Append("))")


                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                        strSQL.Remove(0, strSQL.Length)

                        ' The old example column feeds EX_SENTENCE here, as it does in the example
                        ' table.
                        strSQL.Append(" INSERT INTO T_TERM")
                        strSQL.Append(" (USER_DIV")
                        strSQL.Append(" ,TERM_WORD")
                        strSQL.Append(" ,TERM_KANA")
                        strSQL.Append(" ,TERM_MEAN")
                        strSQL.Append(" ,EX_SENTENCE")
                        strSQL.Append(" ,DELETE_FLG)")
                        strSQL.Append(" SELECT ")
                        strSQL.Append("  " & TERM_DB_KEY_USER_DIV_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_TERM_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_KANA_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_MEAN_REGACY)
                        strSQL.Append(" ," & TERM_DB_KEY_EXAMPLE_REGACY)

                        strSQL.Append(" ," & TERM_DB_KEY_DELETE_FLAG_REGACY)
                        strSQL.Append(" FROM " _
                                      & strMasterDBLegacy & TERM_DB_TABLE_TERM_REGACY)
                        strSQL.Append(" WHERE " & TERM_DB_KEY_USER_DIV_REGACY _
                                      & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))

                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)


                        ' Specification data has two older shapes. From 1.3, the header and
                        ' sentence tables are copied directly, keeping their IDs; a 1.2 file has
                        ' one flat table that is split into headers and sentences below. Files
                        ' below 1.2 get no specification rows.
                        If dvCurV >= New Version(1, 3) Then

                            '明細書例文
                            strSQL.Remove(0, strSQL.Length)

                            ' Header IDs from the old file are kept, so the copied sentence rows
                            ' still point at the right headers.
                            strSQL.Append(" INSERT INTO T_SPEC_HEADER")
                            strSQL.Append(" (HEADER_ID")
                            strSQL.Append(" ,SRC_FILE")
                            strSQL.Append(" ,DOC_NO")
                            strSQL.Append(" ,PATENT_NAME)")

                            strSQL.Append(" SELECT ")
                            strSQL.Append("  " & TERM_DB_KEY_HEADER_ID_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_SOURCE_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_DOC_NO_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_PATENT_NAME_REGACY)
                            strSQL.Append(" FROM " _
                                          & strMasterDBLegacy & TERM_DB_TABLE_SPEC_HEADER_REGACY)

                            objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                            strSQL.Remove(0, strSQL.Length)

                            strSQL.Append(" INSERT INTO T_SPEC")
                            strSQL.Append(" (HEADER_ID")
                            strSQL.Append(" ,ITEM_ID")
                            strSQL.Append(" ,PARAGRAPH_NO")
                            strSQL.Append(" ,SENTENCE_NO")
                            strSQL.Append(" ,EX_SENTENCE)")

                            strSQL.Append(" SELECT")
                            strSQL.Append("  " & TERM_DB_KEY_HEADER_ID_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_FORM_KEY_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_PARAGRAPH_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_SENTENCE_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_EXAMPLE_REGACY)


                            strSQL.Append(" FROM " _
                                      & strMasterDBLegacy & TERM_DB_TABLE_SPECIFICATION_REGACY)

                            objDBLegacy.ExecuteNonQuery(strSQL.ToString)


                        ElseIf dvCurV >= New Version(1, 2) Then

                            ' Reads the flat rows under a form-key condition on PATENT_NAME,
                            ' ordered by source, form key and paragraph. The ordering keeps each
                            ' source's rows together, and the header numbering below depends on
                            ' that.
                            strSQL.Remove(0, strSQL.Length)
                            strSQL.Append("SELECT *")
                            strSQL.Append(" FROM " _
                                          & strMasterDBLegacy & TERM_DB_TABLE_SPECIFICATION_REGACY)

                            strSQL.Append(" WHERE " & TERM_DB_KEY_FORM_KEY_REGACY & " " _
                                          & clsUtil_CW.ConvSQLChar_WhereEqual("PATENT_NAME", True))

                            strSQL.Append(" ORDER BY ")
                            strSQL.Append(" " & TERM_DB_KEY_SOURCE_REGACY)
                            strSQL.Append("," & TERM_DB_KEY_FORM_KEY_REGACY)
                            strSQL.Append("," & TERM_DB_KEY_PARAGRAPH_REGACY)


                            dtSpecDiv = objDBLegacy.GetDataTable(strSQL.ToString)

                            ' Header IDs start again at 1 in the rebuilt file and rise by one for
                            ' each new source. Example: sources A, A, B give headers 1, 1, 2.
                            Dim intHeaderID As Integer = 0

                            For intCnt = 0 To dtSpecDiv.Rows.Count - 1
                                With dtSpecDiv.Rows(intCnt)

                                    strSource = "" & .Item(TERM_DB_KEY_SOURCE_REGACY)
                                    strFormKey = "" & .Item(TERM_DB_KEY_FORM_KEY_REGACY)
                                    strKey = CStr(.Item(TERM_DB_KEY_PARAGRAPH_REGACY))
                                    ' Next, runs of five or more ASCII or full-width hyphens are
                                    ' stripped from the text. A run of six dashes between two
                                    ' words disappears; a run of four stays.
                                    strWord = "" & .Item(TERM_DB_KEY_EXAMPLE_REGACY)

                                    'Ver.1.1.1.0 例文内にある罫線を削除
                                    strWord = Regex.Replace("" & strWord, "[－\-]{5,}", "")


                                End With

                                ' The old FIGURE key is stored under the name FIGURE_EXPLAIN.
                                If strFormKey = "FIGURE" Then
                                    strFormKey = "FIGURE_EXPLAIN"
                                End If

                                ' A new source starts a new header. That source's PATENT_NAME row
                                ' is looked up separately, and its text is passed as the
                                ' patent-name argument, with the document number left blank.
                                If strSource <> strHeaderID Then
                                    intHeaderID += 1

                                    'Ver.1.1.3.0 発明の名称を取得
                                    strSQL.Remove(0, strSQL.Length)
                                    strSQL.Append("SELECT 例文")
                                    strSQL.Append(" FROM " & strMasterDBLegacy & TERM_DB_TABLE_SPECIFICATION_REGACY)
                                    strSQL.Append(" WHERE " & TERM_DB_KEY_SOURCE_REGACY _
                                                  & " " & clsUtil_CW.ConvSQLChar_WhereEqual(strSource, False))
                                    strSQL.Append(" AND " & TERM_DB_KEY_FORM_KEY_REGACY _
                                                  & " " & clsUtil_CW.ConvSQLChar_WhereEqual("PATENT_NAME", False))

                                    ' When the source has no PATENT_NAME row, an empty name is
                                    ' stored in the header.
                                    dtWordsDiv = objDBLegacy.GetDataTable(strSQL.ToString)

                                    If dtWordsDiv.Rows.Count = 0 Then
                                        strDocNo = ""
                                    Else
                                        strDocNo = "" _
                                                   & dtWordsDiv.Rows(0).Item(TERM_DB_KEY_EXAMPLE_REGACY)
                                    End If

                                    ' Arguments are source, then an empty document number, then
                                    ' the looked-up text as the patent name; the remaining header
                                    ' fields are passed empty.
                                    Call AddSpecDBHeaderData(objDBLegacy, intHeaderID, strSource, "", strDocNo, "", "", "", "")
                                End If

                                ' Each flat row is split into sentences by AddSpecDBData under the
                                ' current header. Its paragraph text must convert to an integer.
                                Call AddSpecDBData(objDBLegacy, intHeaderID, strFormKey, CInt(strKey), strWord)

                                ' The previous source is updated only after the row has been
                                ' inserted, so the comparison above always looks at the row
                                ' before.
                                strHeaderID = strSource

                            Next intCnt


                        End If

                        ' Thesaurus groups exist from 1.4 onward and are copied unchanged.
                        If dvCurV >= New Version(1, 4) Then

                            'シソーラス
                            strSQL.Remove(0, strSQL.Length)

                            strSQL.Append(" INSERT INTO T_THESAURUS")
                            strSQL.Append(" (TH_GROUP")
                            strSQL.Append(" ,TH_WORD)")

                            strSQL.Append(" SELECT ")
                            strSQL.Append("  " & TERM_DB_KEY_GROUP_REGACY)
                            strSQL.Append(" ," & TERM_DB_KEY_WORD_REGACY)
                            strSQL.Append(" FROM " _
                                          & strMasterDBLegacy & TERM_DB_TABLE_THESAURUS_REGACY)

                            objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                        End If

                        ' All rebuild inserts commit together.
                        objDBLegacy.Commit()

                    Catch ex As Exception
                        ' On failure the rollback leaves the template copy unchanged. The
                        ' exception is rethrown, so the copy over strFile never runs and the
                        ' original file stays as it was.
                        objDBLegacy.Rollback()
                        Throw ex
                    End Try

                    objDBLegacy.DBDisConnect()
                    ' Once the working connection is closed, the rebuilt copy replaces strFile and
                    ' is compacted. blnRebuilt then changes how the next steps behave.
                    System.IO.File.Copy(fTmp.FileName, strFile, True)

                    clsMDBMaint_CW.CompactDatabase(strFile, PARAM_DB_PWD)
                    blnRebuilt = True

                End If


                ' Runs for every file below 1.7, rebuilt or not. strFile itself is opened for
                ' writing, and a second template copy serves only as a read source through
                ' strMasterDB.
                If dvCurV < New Version(1, 7) Then

                    Dim fTmp As New clsUtil_CW.TempFile("", False)

                    '新しい正常ファイルを一時ファイルとして複写
                    System.IO.File.Copy(GetSystemTermDBName, fTmp.FileName, True)

                    '接続
                    Dim strMasterDB As String = "[" & fTmp.FileName & ";pwd=" & PARAM_DB_PWD & "]."

                    ' From here the writes go to strFile directly, inside one transaction.
                    objDBLegacy.DBConnect(strFile, PARAM_DB_PWD, False)

                    Try
                        objDBLegacy.BeginTransaction()

                        '上位・下位語は「用語検索DB」にないので
                        '一時ファイルの「PatStory.tmp」から読み込む

                        strSQL.Remove(0, strSQL.Length)

                        ' Removes every pair in strFile whose two words match a row of the
                        ' template's V1_6_SUPER_LOW_MNT, whatever its user division.
                        strSQL.Append(" DELETE FROM T_SUPER_LOW")
                        strSQL.Append(" WHERE ID IN (")
                        strSQL.Append(" SELECT " _
                                        & TERM_DB_KEY_ID_REGACY)
                        strSQL.Append(" FROM (")

                        strSQL.Append(" SELECT " _
                                      & " a.WORD_SUPER" _
                                      & ",a.WORD_LOW" _
                                      & ",a.ID")

                        strSQL.Append(" FROM T_SUPER_LOW a")

                        strSQL.Append(" INNER JOIN " & strMasterDB & "V1_6_SUPER_LOW_MNT b")
                        strSQL.Append(" ON  a.WORD_SUPER = b.WORD_SUPER")
                        strSQL.Append(" AND a.WORD_LOW = b.WORD_LOW")

                        strSQL.Append("))")

                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)


                        strSQL.Remove(0, strSQL.Length)

                        ' Then inserts only the template rows with delete flag False. Pairs
                        ' flagged as deleted in the template are therefore removed from the file
                        ' and not added back.
                        strSQL.Append(" INSERT INTO T_SUPER_LOW")
                        strSQL.Append(" (USER_DIV")
                        strSQL.Append(" ,WORD_SUPER")
                        strSQL.Append(" ,WORD_LOW")
                        strSQL.Append(" ,WORD_NOTE")
                        strSQL.Append(" ,DELETE_FLG)")
                        strSQL.Append(" SELECT ")
                        strSQL.Append("  USER_DIV")
                        strSQL.Append(" ,WORD_SUPER")
                        strSQL.Append(" ,WORD_LOW")
                        strSQL.Append(" ,WORD_NOTE")
                        strSQL.Append(" ,DELETE_FLG")
                        strSQL.Append(" FROM " & strMasterDB & "V1_6_SUPER_LOW_MNT")
                        strSQL.Append(" WHERE DELETE_FLG" _
                                      & " " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                        'バージョン設定
                        strSQL.Remove(0, strSQL.Length)

                        ' The file is marked 1.7 here, or 1.10 if it was rebuilt from the template.
                        ' The next block tests dvCurV, read at the start, and runs unless the file was rebuilt.
                        strSQL.Append(" UPDATE M_PARAMS SET")
                        strSQL.Append("  VERSION_MAJOR" _
                                        & " = " & CStr(dv.Major))
                        strSQL.Append(" ,VERSION_MINOR" _
                                        & " = " & CStr(If(blnRebuilt, dv.Minor, 7)))

                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                        ' As in the rebuild, a failure rolls back and rethrows, and the Finally
                        ' below still closes the connection and the wait window.
                        objDBLegacy.Commit()

                    Catch ex As Exception
                        objDBLegacy.Rollback()
                        Throw ex
                    End Try

                    objDBLegacy.DBDisConnect()

                End If


            End If


            'Ver.1.1.4
            If dvCurV < New Version(1, 10) AndAlso Not blnRebuilt Then

                ' Reopens strFile with write access; files at 1.7 or later still hold the
                ' read-only connection from the version check. Everything below shares one
                ' transaction.
                objDBLegacy.DBDisConnect()
                objDBLegacy.DBConnect(strFile, PARAM_DB_PWD, False)

                Try
                    objDBLegacy.BeginTransaction()

                    ' Only for files below 1.8: rewrites one fixed WORD_LOW value on a single
                    ' system pair with USER_DIV '0'.
                    If dvCurV < New Version(1, 8) Then

                        '1.8フォーマット
                        strSQL.Remove(0, strSQL.Length)

                        strSQL.Append(" UPDATE T_SUPER_LOW SET")
                        strSQL.Append("  WORD_LOW = 'チタン'")
                        strSQL.Append(" WHERE USER_DIV='0'")
                        strSQL.Append(" AND WORD_SUPER='金属酸化物'")
                        strSQL.Append(" AND WORD_LOW='タン'")
                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    End If

                    If dvCurV < New Version(1, 9) Then

                        '1.9フォーマット
                        strSQL.Remove(0, strSQL.Length)
                        ' Only files below 1.9 get this column; a 1.9 file already has it.
                        strSQL.Append("ALTER TABLE T_SPEC_HEADER ADD COLUMN FILE_TIME_STAMP TEXT(14)")
                        objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    End If



                    ' Every step from here to the version update runs for every file below 1.10
                    ' that was not rebuilt. These steps are the time-stamp index, three more
                    ' header columns with their indexes, and the applicant and inventor tables.
                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_FILE_TIME_STAMP")
                    strSQL.Append(" ON T_SPEC_HEADER (FILE_TIME_STAMP)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("ALTER TABLE T_SPEC_HEADER ADD COLUMN APP_DATE TEXT(8)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_APP_DATE")
                    strSQL.Append(" ON T_SPEC_HEADER (APP_DATE)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("ALTER TABLE T_SPEC_HEADER ADD COLUMN SEIRI_NO TEXT(10)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_SEIRI_NO")
                    strSQL.Append(" ON T_SPEC_HEADER (SEIRI_NO)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("ALTER TABLE T_SPEC_HEADER ADD COLUMN IPC TEXT(255)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    ' These master tables map a name to a numeric ID. Both the ID and the name are
                    ' unique, and ID is an autonumber key. AddApplicantData and AddInventorData
                    ' assign the numeric IDs themselves.
                    strSQL.Append("CREATE TABLE M_APPLICANT")
                    strSQL.Append(" (APPLICANT_ID INTEGER NOT NULL")
                    strSQL.Append(" ,APPLICANT_NAME TEXT(255) WITH COMPRESSION NOT NULL")
                    strSQL.Append(" ,ID Counter(1,1)")
                    strSQL.Append(" ,CONSTRAINT PrimaryKey PRIMARY KEY")
                    strSQL.Append(" (ID)")
                    strSQL.Append(" ,CONSTRAINT IDX_APPLICANT_ID UNIQUE")
                    strSQL.Append(" (APPLICANT_ID)")

                    strSQL.Append(" ,CONSTRAINT IDX_APPLICANT_NAME UNIQUE")
                    strSQL.Append(" (APPLICANT_NAME))")

                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE TABLE M_INVENTOR")
                    strSQL.Append(" (INVENTOR_ID INTEGER NOT NULL")
                    strSQL.Append(" ,INVENTOR_NAME TEXT(255) WITH COMPRESSION NOT NULL")
                    strSQL.Append(" ,ID Counter(1,1)")
                    strSQL.Append(" ,CONSTRAINT PrimaryKey PRIMARY KEY")
                    strSQL.Append(" (ID)")
                    strSQL.Append(" ,CONSTRAINT IDX_INVENTOR_ID UNIQUE")
                    strSQL.Append(" (INVENTOR_ID)")
                    strSQL.Append(" ,CONSTRAINT IDX_INVENTOR_NAME UNIQUE")
                    strSQL.Append(" (INVENTOR_NAME))")

                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    ' These link tables tie a specification header to an applicant or inventor.
                    ' Only the autonumber key is unique, so the same pair can be stored more than
                    ' once.
                    strSQL.Append("CREATE TABLE T_APPLICANT")
                    strSQL.Append(" (HEADER_ID INTEGER NOT NULL")
                    strSQL.Append(" ,APPLICANT_ID INTEGER NOT NULL")
                    strSQL.Append(" ,ID Counter(1,1)")
                    strSQL.Append(" ,CONSTRAINT PrimaryKey PRIMARY KEY")
                    strSQL.Append(" (ID))")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_HEADER_ID")
                    strSQL.Append(" ON T_APPLICANT (HEADER_ID)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_APPLICANT_ID")
                    strSQL.Append(" ON T_APPLICANT (APPLICANT_ID)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE TABLE T_INVENTOR")
                    strSQL.Append(" (HEADER_ID INTEGER NOT NULL")
                    strSQL.Append(" ,INVENTOR_ID INTEGER NOT NULL")
                    strSQL.Append(" ,ID Counter(1,1)")
                    strSQL.Append(" ,CONSTRAINT PrimaryKey PRIMARY KEY")
                    strSQL.Append(" (ID))")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_HEADER_ID")
                    strSQL.Append(" ON T_INVENTOR (HEADER_ID)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("CREATE INDEX IDX_INVENTOR_ID")
                    strSQL.Append(" ON T_INVENTOR (INVENTOR_ID)")
                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    'バージョン設定
                    strSQL.Remove(0, strSQL.Length)

                    ' The version is written last, inside the same transaction as the schema
                    ' changes, so a failure before commit leaves the old number stored.
                    strSQL.Append(" UPDATE M_PARAMS SET")
                    strSQL.Append("  VERSION_MAJOR" _
                                    & " = " & CStr(dv.Major))
                    strSQL.Append(" ,VERSION_MINOR" _
                                    & " = " & CStr(dv.Minor))

                    objDBLegacy.ExecuteNonQuery(strSQL.ToString)

                    objDBLegacy.Commit()

                Catch ex As Exception

                    objDBLegacy.Rollback()

                    Throw ex

                End Try


            End If
        Finally
            ' Runs on success and on failure: the working connection is closed, the wait window is
            ' closed, and the parent is repainted, with repaint errors ignored.
            objDBLegacy.DBDisConnect()

            'Ver.1.1.4 追加

            If Not frmWaite Is Nothing Then
                frmWaite.Close()
            End If
            Try
                If Not clsUtil_CW.IsFormClosed(frmParent) AndAlso frmParent.Visible Then frmParent.Update()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '   類義語処理
    '-----------------------------------------------------------------------------

    Public Shared Function GetThesaurusList(strWord As String,
                                            objDB As clsDB_MDB_CW,
                                            Optional blnIncludeMe As Boolean = True) As List(Of String)

        ' Builds a synonym list. strWord comes first when blnIncludeMe is True, followed by every
        ' distinct TH_WORD from any group that contains strWord. The outer TH_WORD condition
        ' passes True to ConvSQLChar_WhereEqual, while the inner group lookup passes False. If the
        ' word belongs to two groups, words from both groups are returned.
        Dim dtThesaurusList As DataTable
        Dim lngCnt As Integer
        Dim strSQL As New System.Text.StringBuilder
        Dim strGroup As String
        Dim wordList As New List(Of String)


        If blnIncludeMe Then

            wordList.Add(strWord)

        End If

        ' Without a database, only the starting list is returned; it is empty when blnIncludeMe is
        ' False.
        If objDB Is Nothing Then
            Return wordList

        End If

        strSQL.Remove(0, strSQL.Length)

        strSQL.Append(" SELECT DISTINCT TH_WORD")
        strSQL.Append(" FROM T_THESAURUS")
        strSQL.Append(" WHERE TH_WORD" _
                      & " " & clsUtil_CW.ConvSQLChar_WhereEqual(strWord, True))

        strSQL.Append(" AND   TH_GROUP" _
                      & " IN (")


        strSQL.Append(" SELECT TH_GROUP")
        strSQL.Append(" FROM T_THESAURUS")
        strSQL.Append(" WHERE TH_WORD" _
                      & " " & clsUtil_CW.ConvSQLChar_WhereEqual(strWord, False) & ")")


        ' The query has no ORDER BY, so words are added in whatever order the database returns
        ' them.
        dtThesaurusList = objDB.GetDataTable(strSQL.ToString)

        For lngCnt = 0 To dtThesaurusList.Rows.Count - 1

            With dtThesaurusList.Rows(lngCnt)

                strGroup = CStr(.Item("TH_WORD"))
                wordList.Add(strGroup)

            End With
        Next lngCnt

        Return wordList
    End Function

    '-----------------------------------------------------------------------------
    '   明細書例文ヘッダーの追加
    '-----------------------------------------------------------------------------

    Public Shared Sub AddSpecDBHeaderData(objDB As clsDB_MDB_CW,
                                           intHeaderID As Integer,
                                           strSource As String,
                                           strDocNo As String,
                                           strPatentName As String,
                                           strFileTimeStamp As String,
                                           strAppDate As String,
                                           strSeiriNo As String,
                                           strIPC As String)
        ' Inserts one header row under the caller's ID. The sentence, image, applicant and
        ' inventor helpers reuse the same ID to tie their rows to this header.
        Dim strSQL As New StringBuilder

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append(" INSERT INTO T_SPEC_HEADER")
        strSQL.Append(" (HEADER_ID")
        strSQL.Append(" ,SRC_FILE")
        strSQL.Append(" ,DOC_NO")
        strSQL.Append(" ,PATENT_NAME)")
        strSQL.Append(" VALUES ")
        strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intHeaderID))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strSource))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strDocNo))
        ' Left keeps at most 255 characters, so a 300-character name is stored as its first 255.
        strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(Left(strPatentName, 255)) & ")")
        objDB.ExecuteNonQuery(strSQL.ToString)


    End Sub

    Public Shared Sub AddApplicantData(objDB As clsDB_MDB_CW,
                                       intHeaderID As Integer,
                                       strApplicant As String)
        ' Finds the applicant's numeric ID by name or creates one, then always adds one link row
        ' for intHeaderID. Example: with IDs 1 to 3 present, a new name gets 4, while a known name
        ' reuses its ID without touching M_APPLICANT. Calling twice for the same header and name
        ' adds two link rows.
        Dim dtBase As DataTable
        Dim strSQL As New StringBuilder
        Dim intApplicantID As Integer

        ' -1 marks "not found"; IDs created here start at 1.
        intApplicantID = -1

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append(" SELECT APPLICANT_ID")
        strSQL.Append(" FROM M_APPLICANT")
        strSQL.Append(" WHERE APPLICANT_NAME " _
                                      & clsUtil_CW.ConvSQLChar_WhereEqual(strApplicant, False))
        dtBase = objDB.GetDataTable(strSQL.ToString)

        If dtBase.Rows.Count > 0 Then
            intApplicantID = CInt(dtBase.Rows(0).Item("APPLICANT_ID"))
        End If

        If intApplicantID < 0 Then

            strSQL.Remove(0, strSQL.Length)
            strSQL.Append("SELECT MAX(APPLICANT_ID) AS MAX_ID")
            strSQL.Append(" FROM M_APPLICANT")

            dtBase = objDB.GetDataTable(strSQL.ToString)

            If dtBase.Rows.Count > 0 Then

                ' NullToZero turns MAX over an empty table into 0, so the first applicant gets ID
                ' 1.
                intApplicantID = CInt(clsUtil_CW.NullToZero(dtBase.Rows(0).Item("MAX_ID")))

            End If

            intApplicantID += 1

            strSQL.Remove(0, strSQL.Length)
            strSQL.Append(" INSERT INTO M_APPLICANT")
            strSQL.Append(" (APPLICANT_ID")
            strSQL.Append(" ,APPLICANT_NAME)")
            strSQL.Append(" VALUES ")
            strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intApplicantID))
            strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strApplicant) & ")")
            objDB.ExecuteNonQuery(strSQL.ToString)

        End If

        ' The link row is written in both cases, using the ID that was found or the one just
        ' created.
        strSQL.Remove(0, strSQL.Length)
        strSQL.Append(" INSERT INTO T_APPLICANT")
        strSQL.Append(" (HEADER_ID")
        strSQL.Append(" ,APPLICANT_ID)")
        strSQL.Append(" VALUES ")
        strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intHeaderID))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLNum(intApplicantID) & ")")
        objDB.ExecuteNonQuery(strSQL.ToString)

    End Sub


    Public Shared Sub AddInventorData(objDB As clsDB_MDB_CW,
                                   intHeaderID As Integer,
                                   strInventor As String)
        ' Same find-or-create pattern for inventors, using M_INVENTOR and T_INVENTOR. A new name
        ' gets the current maximum plus one, and a known name reuses its ID.
        Dim dtBase As DataTable
        Dim strSQL As New StringBuilder
        Dim intInventorID As Integer

        intInventorID = -1

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append(" SELECT INVENTOR_ID")
        strSQL.Append(" FROM M_INVENTOR")
        strSQL.Append(" WHERE INVENTOR_NAME " _
                                      & clsUtil_CW.ConvSQLChar_WhereEqual(strInventor, False))
        dtBase = objDB.GetDataTable(strSQL.ToString)

        If dtBase.Rows.Count > 0 Then
            intInventorID = CInt(dtBase.Rows(0).Item("INVENTOR_ID"))
        End If

        If intInventorID < 0 Then

            strSQL.Remove(0, strSQL.Length)
            strSQL.Append("SELECT MAX(INVENTOR_ID) AS MAX_ID")
            strSQL.Append(" FROM M_INVENTOR")

            dtBase = objDB.GetDataTable(strSQL.ToString)

            If dtBase.Rows.Count > 0 Then

                ' An empty M_INVENTOR table yields 0 here, so the first inventor gets ID 1.
                intInventorID = CInt(clsUtil_CW.NullToZero(dtBase.Rows(0).Item("MAX_ID")))

            End If

            intInventorID += 1

            strSQL.Remove(0, strSQL.Length)
            strSQL.Append(" INSERT INTO M_INVENTOR")
            strSQL.Append(" (INVENTOR_ID")
            strSQL.Append(" ,INVENTOR_NAME)")
            strSQL.Append(" VALUES ")
            strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intInventorID))
            strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strInventor) & ")")
            objDB.ExecuteNonQuery(strSQL.ToString)

        End If

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append(" INSERT INTO T_INVENTOR")
        strSQL.Append(" (HEADER_ID")
        strSQL.Append(" ,INVENTOR_ID)")
        strSQL.Append(" VALUES ")
        strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intHeaderID))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLNum(intInventorID) & ")")
        objDB.ExecuteNonQuery(strSQL.ToString)

    End Sub

    '-----------------------------------------------------------------------------
    '   明細書例文項目の追加
    '-----------------------------------------------------------------------------

    Public Shared Sub AddSpecDBData(objDB As clsDB_MDB_CW,
                                     intHeaderID As Integer,
                                     strFormKey As String,
                                     intParagraph As Integer,
                                     strText As String)

        ' Splits strText into sentences and inserts each non-blank one under the given header,
        ' form key and paragraph. Example: "X。Y（Z。）W" becomes "X。", "Y（Z。）" and "W", stored as
        ' sentences 1, 2 and 3.
        Dim strSQL As New StringBuilder
        Dim strBuf() As String
        Dim intCnt As Integer
        Dim strSentence As String

        ' A marker is placed after each ideographic full stop together with any ASCII or
        ' full-width closing parentheses that follow it, so the split falls after the bracket and
        ' the stop stays with its sentence. "" & turns a Nothing text into an empty string.
        strText = Regex.Replace("" & strText, "。[\)）]*", "$&###DELIMITER_PERIOD###")
        strBuf = Split(strText, "###DELIMITER_PERIOD###")

        For intCnt = 0 To strBuf.Length - 1

            ' Blank pieces are skipped. For "X。Y。" the split gives "X。", "Y。" and an empty last
            ' piece, and only the first two are stored.
            strSentence = clsUtil_CW.TrimMultiLine(strBuf(intCnt))

            'Ver.1.1.4.1 文が空白の場合は不正なデータを入れない
            If strSentence <> "" Then

                strSQL.Remove(0, strSQL.Length)
                strSQL.Append(" INSERT INTO T_SPEC")
                strSQL.Append(" (HEADER_ID")
                strSQL.Append(" ,ITEM_ID")
                strSQL.Append(" ,PARAGRAPH_NO")
                strSQL.Append(" ,SENTENCE_NO")
                strSQL.Append(" ,EX_SENTENCE)")
                strSQL.Append(" VALUES ")
                strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intHeaderID))
                strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strFormKey))
                strSQL.Append(" ," & clsUtil_CW.ConvSQLNum(intParagraph))
                ' SENTENCE_NO is the piece's 1-based position in the split result, not a count of
                ' stored rows.
                strSQL.Append(" ," & clsUtil_CW.ConvSQLNum(intCnt + 1))
                strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strSentence) & ")")

                objDB.ExecuteNonQuery(strSQL.ToString)

            End If

        Next intCnt

    End Sub

    Public Shared Sub AddSpecImgDBData(objDB As clsDB_MDB_CW,
                                        intHeaderID As Integer,
                                        intType As Integer,
                                        intDocType As Integer,
                                        strImgNo As String,
                                        strFileName As String)

        ' Inserts one image row linking the header ID, the two numeric kinds, the image number and
        ' the file name; values are formatted by ConvSQLNum and ConvSQLChar, as in the other
        ' insert helpers.
        Dim strSQL As New StringBuilder

        strSQL.Remove(0, strSQL.Length)
        strSQL.Append(" INSERT INTO T_SPEC_IMAGE")
        strSQL.Append(" (HEADER_ID")
        strSQL.Append(" ,IMG_TYPE")
        strSQL.Append(" ,DOC_ID")
        strSQL.Append(" ,IMG_NO")
        strSQL.Append(" ,IMG_FILE_NAME)")
        strSQL.Append(" VALUES ")
        strSQL.Append(" (" & clsUtil_CW.ConvSQLNum(intHeaderID))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLNum(intType))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLNum(intDocType))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strImgNo))
        strSQL.Append(" ," & clsUtil_CW.ConvSQLChar(strFileName) & ")")
        objDB.ExecuteNonQuery(strSQL.ToString)

    End Sub
    '-----------------------------------------------------------------------------
    '   明細書例文格納用PICディレクトリ
    '   （明細書例分データベース名 + ".images"）
    '-----------------------------------------------------------------------------

    Public Shared Function GetSpecImgBasePath(objDB As clsDB_MDB_CW) As String

        ' Passes the open connection's file path to the path-based overload, so the image folder
        ' follows whichever file the connection opened.
        Return GetSpecImgBasePath(objDB.MDBFile)

    End Function
    ''' <summary>
    ''' Stores and finds the term database path under HKEY_CURRENT_USER, in a key built from the
    ''' company and product names. ProductName must be set before DBPath is used, because both
    ''' accessors read the key path it builds, and that path is shared by all instances.
    ''' </summary>
    Public Class DRALARATermDB
        '-------------------------------------------------------
        '   定数
        '-------------------------------------------------------
        Private Const REG_KEY_ROOT As String = "SoftWare"

        'レジストリ（旧タイプ）
        Private Const TERM_DB_FILE_NAME As String = "TermDB"
        ''' <summary>
        ''' Name of the entry in the older per-product parameter store that may still hold a path;
        ''' it is read only when the registry value is empty.
        ''' </summary>
        Private Const LEGACY_PARAM_USER_TERM_DATABASE_NAME As String = "TERM_DATABASE_NAME"

        '-------------------------------------------------------
        '   モジュール変数
        '-------------------------------------------------------
        Private Shared m_strProductName As String = ""
        ''' <summary>
        ''' Registry path below CurrentUser, rebuilt each time ProductName is assigned; it stays
        ''' Nothing until then.
        ''' </summary>
        Private Shared m_strRegKey As String

        ''' <summary>
        ''' プロダクト名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property ProductName() As String
            Set(ByVal Value As String)
                m_strProductName = Value

                ' Example: company "A" and product "B" give the key path "SoftWare\A\B".
                m_strRegKey = REG_KEY_ROOT & "\" _
                              & Application.CompanyName & "\" _
                              & m_strProductName

            End Set
            Get

                Return m_strProductName

            End Get
        End Property

        ''' <summary>
        ''' データーベースパス取得/保存
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DBPath() As Object
            Set(ByVal Value As Object)

                ' Writes straight to the registry; nothing is cached on the instance.
                SetRegDBPath(CStr(Value))

            End Set
            Get

                ' Queries the registry on every read, and may also move a path over from the older
                ' store.
                Return GetRegDBPath()

            End Get
        End Property

        ''' <summary>
        '''データーベースパス取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetRegDBPath() As String
            ' Reads the TermDB value. When it is missing or empty, falls back to the older
            ' parameters of the listed product names, takes the first non-empty path, and writes
            ' it to the new key so later reads find it directly. Returns an empty string when
            ' neither store has a path.
            Dim rgKey As RegistryKey
            Dim strPathName As String
            Dim hashVersion As Hashtable
            Dim lstProductName As List(Of String)

            strPathName = ""

            rgKey = Nothing

            ' OpenSubKey returns Nothing when the key does not exist yet, which is treated the
            ' same as an empty value.
            rgKey = Registry.CurrentUser.OpenSubKey(m_strRegKey)

            If Not rgKey Is Nothing Then
                ' "" & turns a missing value into an empty string, so the fallback test below also
                ' covers it.
                strPathName = "" & CStr(rgKey.GetValue(TERM_DB_FILE_NAME))
                rgKey.Close()
            End If

            If strPathName = "" Then

                ' 従来のバージョンから
                lstProductName = New List(Of String)
                ' Only one earlier product name is searched. Adding names to this list extends the
                ' fallback, and the first non-empty match wins.
                lstProductName.Add("PatStoryC")

                For Each strProductName As String In lstProductName

                    hashVersion = clsUtil_CW.GetAppUserPara(strProductName)
                    strPathName = "" & hashVersion(LEGACY_PARAM_USER_TERM_DATABASE_NAME)

                    If strPathName <> "" Then
                        ' 最初に見つかったものを採用
                        Exit For
                    End If
                Next

                If strPathName <> "" Then
                    ' 新しいレジストリに更新
                    SetRegDBPath(strPathName)
                End If
            End If

            Return strPathName
        End Function

        ''' <summary>
        ''' データーベースパスの書き込み
        ''' </summary>
        ''' <param name="strFileName"></param>
        ''' <remarks></remarks>
        Private Sub SetRegDBPath(ByVal strFileName As String)
            Dim rgKey As RegistryKey

            ' CreateSubKey opens the key or creates it when missing, so the first save also works
            ' for a user who has no key yet.
            rgKey = Registry.CurrentUser.CreateSubKey(m_strRegKey)
            rgKey.SetValue(TERM_DB_FILE_NAME, strFileName)
            rgKey.Close()
        End Sub

    End Class


End Class

' Imports a list of document files into a database on a worker thread while this dialog shows
' progress, then closes itself and leaves a result text in Message. Both constructors funnel into
' SetInit; the Load event starts the thread, and ImportSpecDataFile handles each file in turn,
' replacing any earlier rows and image files for the same document inside one transaction per
' file. The worker talks to the form only through Invoke or BeginInvoke, calling SetProgress
' before each file and once at the end, then ReportImportCompleted to close. The count, total and
' display-name fields are written by the worker and read by SetProgress on the form's thread.
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' 對象文書ファイル登録(進捗表示)ダイアログ　クラス
''' </summary>
''' <remarks></remarks>
Public Class dlgImportSpecDataFile_CW

    ''' <summary>
    ''' Delegate used to marshal ReportImportCompleted onto the form's thread from the worker.
    ''' </summary>
    Private Delegate Sub ReportCompletedDg()
    ''' <summary>
    ''' Delegate used to marshal SetProgress onto the form's thread from the worker.
    ''' </summary>
    Private Delegate Sub SetProgressDg()
    ''' <summary>
    ''' Filled with the 1-based number of the file being read and the total count, for example 2 and
    ''' 5.
    ''' </summary>
    Private Const MSG_LABEL_FMT As String = "{0}/{1}件说明书例文文件读取中．．．" '進捗表示フォーマット
    Private Const COMPACT_DB_MSG As String = "数据优化进行中．．．"
    ''' <summary>
    ''' Result text returned through Message; the worker sets it on completion or error, and
    ''' FormClosing sets it on cancellation only if it is still empty.
    ''' </summary>
    Private m_strMsg As String = ""
    ''' <summary>
    ''' A Thread object can be started only once, so each dialog instance runs the import at most
    ''' once.
    ''' </summary>
    Private m_t As New Threading.Thread(AddressOf ImportSpecDataFile)
    Private m_strDispFile As String = "" '表示件名
    Private m_intCnt As Integer = 0 '処理済件数
    Private m_intMaxCnt As Integer = 0 '処理件数
    ''' <summary>
    ''' The key is the file shown and timestamped; the value, when not empty, is the file actually
    ''' read.
    ''' </summary>
    Private m_lstFile As List(Of KeyValuePair(Of String, String)) '登録対象の文書ファイル(PDF等の形式でも可)[KEY=ファイルパス,VALUE=元の文書ファイル]
    Private m_blnImportImgFile As Boolean = False '図面イメージファイルを取り込む
    Private m_wOwner As IWin32Window '親Window

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="wOwner">親Window</param>
    ''' <param name="astrDocFile">登録対象[文書ファイル配列]</param>
    ''' <param name="blnImportImgFile">図面イメージファイルを取り込む</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal wOwner As IWin32Window, ByVal astrDocFile() As String, ByVal blnImportImgFile As Boolean)
        InitializeComponent()

        Dim lstFile As List(Of KeyValuePair(Of String, String))
        ' Every value is empty, so ImportSpecDataFile reads each path itself.
        lstFile = (From strKey As String In astrDocFile Select New KeyValuePair(Of String, String)(strKey, "")).ToList

        ' Both constructors end here so the form starts in the same state whichever list shape the
        ' caller passes.
        SetInit(wOwner, lstFile, blnImportImgFile)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="wOwner">親Window</param>
    ''' <param name="lstFile">登録対象の文書ファイル(PDF等の形式でも可)[KEY=ファイルパス,VALUE=元の文書ファイル]</param>
    ''' <param name="blnImportImgFile">図面イメージファイルも取り込む</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal wOwner As IWin32Window, ByVal lstFile As List(Of KeyValuePair(Of String, String)), ByVal blnImportImgFile As Boolean)
        InitializeComponent()
        SetInit(wOwner, lstFile, blnImportImgFile)
    End Sub

    ''' <summary>
    ''' 呼び出し元へのメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Message() As String
        Get
            Return m_strMsg
        End Get
    End Property

    ''' <summary>
    ''' 読込時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dlgImportSpecDataFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        '説明書例文文件を読み込む処理を別スレッドで起動する
        Try
            ' The apartment state can only be set before Start, so this order is required.
            m_t.SetApartmentState(Threading.ApartmentState.STA)
            ' As a background thread it does not keep the process alive if the application exits
            ' during an import.
            m_t.IsBackground = True
            m_t.Start()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgImportSpecDataFile_CW.dlgImportSpecDataFile_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Form閉会時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dlgImportSpecDataFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            'スレッド終了
            Try
                ' Abort raises ThreadAbortException in the worker, which ImportSpecDataFile
                ' catches and exits; any exception from Abort itself is ignored so closing always
                ' continues.
                m_t.Abort()
            Catch ex As Exception
            End Try

            ' SetInit leaves DialogResult at Cancel and the worker sets OK only after a run with
            ' no failed files, so this fills the message only when the user closes early.
            If m_strMsg = "" AndAlso Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
                m_strMsg = "因取消操作而处理被中断。"
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgImportSpecDataFile.dlgImportSpecDataFile_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <param name="wOwner">親Window</param>
    ''' <param name="lstFile">文書ファイル(PDF等の形式でも可)[KEY=ファイルパス,VALUE=元の文書ファイル]</param>
    ''' <param name="blnImportImgFile">図面イメージファイルも取り込む</param>
    ''' <remarks></remarks>
    Private Sub SetInit(ByVal wOwner As IWin32Window, ByVal lstFile As List(Of KeyValuePair(Of String, String)), ByVal blnImportImgFile As Boolean)
        Me.m_wOwner = wOwner
        ' The dialog appears in the taskbar only when the owner is not a Form, for example a bare
        ' window handle.
        Me.ShowInTaskbar = Not (TypeOf Me.m_wOwner Is Form)
        Me.m_lstFile = lstFile
        Me.m_blnImportImgFile = blnImportImgFile
        Me.lblFileName.Text = ""
        ' Cancel is the default so that any close that does not come from a completed run counts
        ' as cancelled.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        tip.SetToolTip(Me.cmdCancel, "停止处理")

        Me.m_strMsg = ""
    End Sub

    ''' <summary>
    ''' 説明書例文文件読込処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ImportSpecDataFile()

        ' Run at the end through Invoke on success, or BeginInvoke on error, to close the form.
        Dim docDelegate As ReportCompletedDg = AddressOf ReportImportCompleted

        Dim intErrCnt As Integer = 0 '読み込めなかった文書ファイル件数
        Dim objDB As clsDB_MDB_CW = Nothing
        Dim sbSQL As New StringBuilder

        Try

            ' SetProgress divides by this total, so it is fixed before the first progress call.
            Me.m_intMaxCnt = Me.m_lstFile.Count
            Me.m_intCnt = 0

            'IBRTターム情報を使用可能にする
            Dim cDRALARATermDB As New clsPatStory_DBCommon_CW.DRALARATermDB()
            'DBへの接続
            Dim strPath As String = CStr(cDRALARATermDB.DBPath)
            ' If the connection cannot be made, the exception below sends control to the general
            ' catch, which sets the error message and closes the form.
            objDB = clsPatStory_DBCommon_CW.DBConnect(strPath, Me.m_wOwner, False, False, True)
            If objDB Is Nothing Then
                Throw New clsPatStory_Exception_CW.MDBNotFoundException(strPath)
            End If

            'DBのファイル基準パスの取得
            Dim strBasePath As String = clsPatStory_DBCommon_CW.GetSpecImgBasePath(objDB)

            ' A file that cannot be read is counted and skipped, but a failure while writing a
            ' file stops the whole loop.
            For Each kvile As KeyValuePair(Of String, String) In Me.m_lstFile '文書ファイル分繰り返し
                ' Reading prefers the original file in Value and falls back to Key; display name,
                ' file name and timestamp always come from Key.
                Dim strDocFilePath As String = kvile.Value
                If strDocFilePath = "" Then
                    strDocFilePath = kvile.Key
                End If

                Me.m_strDispFile = kvile.Key '表示用件名
                ' Invoke waits for the form's thread, and m_intCnt still holds the number of
                ' finished files here, so the first call shows 1 of the total at 0 percent.
                Me.Invoke(New SetProgressDg(AddressOf SetProgress))

                '対象文書文件読み込み処理
                Dim blnGetData As Boolean = False
                Dim objDocData As clsPatStory_DocCommon_CW.DocData = Nothing
                Try

                    Dim frmOwner As Form = Nothing
                    ' DocData receives Nothing as its owner when the dialog owner is not a Form.
                    If TypeOf (m_wOwner) Is Form Then frmOwner = DirectCast(m_wOwner, Form)

                    objDocData = New clsPatStory_DocCommon_CW.DocData(frmOwner, strDocFilePath, False, Me.m_blnImportImgFile, False, False, False, False)
                    blnGetData = True
                Catch ex As Exception
                    '文書ファイル読込処理エラー発生時
                    '※ログだけ残して処理を継続する
                    clsLog_CW.WriteLog("dlgImportSpecDataFile_CW.ImportSpecDataFile", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
                    ' Failed reads are counted only for the final message; m_intCnt still advances
                    ' below, so the progress bar reaches its end.
                    intErrCnt += 1
                End Try

                If blnGetData Then
                    '説明書例文文件データが取得できていればDBへの登録処理を行う
                    Dim strSrcDtTm As String = "" '退避フォルダのパス
                    Dim strImgFolderPath As String = ""

                    Try

                        'DBにデータを書き込む為のトランザクションを開始
                        objDB.BeginTransaction()

                        '文書ファイルから書誌事項と明細書と要約書などのデータを取得
                        Dim objClaimData As clsPatStory_DocCommon_CW.ClaimData = objDocData.GetClaimData(False, Nothing)
                        Dim objSpecData As clsPatStory_DocCommon_CW.SpecificationData = objDocData.GetSpecificationData(False, False, Nothing)
                        Dim objApplicationData As clsPatStory_DocCommon_CW.ApplicationData = objDocData.GetApplicationData(False)

                        '段落番号を持っているか
                        Dim blnIsHavingParaNo As Boolean = objSpecData.ExistParagraphNo

                        'DBに登録する書誌事項と明細書該当項を登録するためのデータを作成
                        '-T_SPEC_HEADER
                        Dim strSrcFileName As String = System.IO.Path.GetFileName(Me.m_strDispFile) '元の文書ファイル名
                        ' Yields a 14-digit year-to-second string taken from the Key file, not the
                        ' original document.
                        Dim DT_strSrcDtTm As String = System.IO.File.GetLastWriteTime(Me.m_strDispFile).ToString("yyyyMMddHHmmss") '文書ファイルの更新日時をセット
                        Dim strDocNo As String = objDocData.DocumentNo
                        Dim sqlDocNoCond As String 'データの抽出条件
                        ' A document without a number is matched by source file name among header
                        ' rows whose number is NULL; otherwise the number alone identifies it.
                        If strDocNo = "" Then
                            sqlDocNoCond = " WHERE SRC_FILE " & clsUtil_CW.ConvSQLChar_WhereEqual(strSrcFileName, False) & " AND DOC_NO IS NULL"
                        Else
                            sqlDocNoCond = " WHERE DOC_NO " & clsUtil_CW.ConvSQLChar_WhereEqual(strDocNo, False)
                        End If

                        '同一文書ファイルのデータを削除
                        sbSQL.Remove(0, sbSQL.Length)
                        ' Child tables are cleared first because their subqueries look up
                        ' HEADER_ID in T_SPEC_HEADER; deleting the header row first would leave
                        ' those child rows behind.
                        sbSQL.Append(" DELETE FROM T_SPEC")
                        sbSQL.Append(" WHERE HEADER_ID IN (")
                        sbSQL.Append(" SELECT HEADER_ID")
                        sbSQL.Append(" FROM T_SPEC_HEADER")
                        sbSQL.Append(sqlDocNoCond & ")")
                        objDB.ExecuteNonQuery(sbSQL.ToString)
                        sbSQL.Remove(0, sbSQL.Length)
                        sbSQL.Append(" DELETE FROM T_SPEC_IMAGE")
                        sbSQL.Append(" WHERE HEADER_ID IN (")
                        sbSQL.Append(" SELECT HEADER_ID")
                        sbSQL.Append(" FROM T_SPEC_HEADER")
                        sbSQL.Append(sqlDocNoCond & ")")
                        objDB.ExecuteNonQuery(sbSQL.ToString)
                        sbSQL.Remove(0, sbSQL.Length)
                        sbSQL.Append(" DELETE FROM T_APPLICANT")
                        sbSQL.Append(" WHERE HEADER_ID IN (")
                        sbSQL.Append(" SELECT HEADER_ID")
                        sbSQL.Append(" FROM T_SPEC_HEADER")
                        sbSQL.Append(sqlDocNoCond & ")")
                        objDB.ExecuteNonQuery(sbSQL.ToString)
                        sbSQL.Remove(0, sbSQL.Length)
                        sbSQL.Append(" DELETE FROM T_INVENTOR")
                        sbSQL.Append(" WHERE HEADER_ID IN (")
                        sbSQL.Append(" SELECT HEADER_ID")
                        sbSQL.Append(" FROM T_SPEC_HEADER")
                        sbSQL.Append(sqlDocNoCond & ")")
                        objDB.ExecuteNonQuery(sbSQL.ToString)
                        sbSQL.Remove(0, sbSQL.Length)
                        sbSQL.Append(" DELETE FROM T_SPEC_HEADER")
                        sbSQL.Append(sqlDocNoCond)
                        objDB.ExecuteNonQuery(sbSQL.ToString)

                        '書誌事項を作成
                        '-HEADER_ID
                        Dim intHeaderID As Integer = 0
                        ' The next ID is the current maximum plus one, taken after the deletes;
                        ' for example, if the deleted header held the highest ID 7, the new header
                        ' is 7 again.
                        sbSQL.Remove(0, sbSQL.Length)
                        sbSQL.Append("SELECT MAX(HEADER_ID) AS MAX_ID")
                        sbSQL.Append(" FROM T_SPEC_HEADER")
                        Dim objDT As DataTable = objDB.GetDataTable(sbSQL.ToString)
                        If objDT.Rows.Count > 0 Then
                            ' MAX over an empty table returns NULL, which is passed through
                            ' NullToZero before CInt, so the first header gets ID 1.
                            intHeaderID = CInt(clsUtil_CW.NullToZero(objDT.Rows(0)("MAX_ID")))
                        End If
                        intHeaderID += 1
                        Dim submitTime As String

                        Dim strPatentName As String = CStr(objDocData.OriginalPatentName)  '発明の名称
                        ' The name from the document data wins, and the one from the specification
                        ' is used only when it is empty.
                        If strPatentName = "" Then  '元の発明の名称が存在しなかった場合、明細書の発明の名称を使用。
                            strPatentName = objSpecData.PatentName
                        End If

                        submitTime = clsUtil_CW.ConvStrDateToYYYYMMDD(objApplicationData.SubmitDate)
                        Dim seiriNo As String = objApplicationData.SeiriNo
                        Dim IPC As String = objApplicationData.IPC
                        clsPatStory_DBCommon_CW.AddSpecDBHeaderData(objDB, intHeaderID, strSrcFileName, strDocNo, strPatentName, _
                                                                 DT_strSrcDtTm, submitTime, seiriNo, IPC) '項目追加

                        '該当ページに挿入する明細書本文項目リストを取得
                        Dim lstPSItemData As New List(Of clsPatStory_DocCommon_CW.PSItemData)
                        ' Claims, specification items and figure explanations are merged, and only
                        ' leaf items are kept, so parent headings produce no rows of their own.
                        lstPSItemData.AddRange(objClaimData.ClaimList)
                        lstPSItemData.AddRange(objSpecData.SpecificationItemList)
                        lstPSItemData.AddRange(objSpecData.FigureExplanationList)
                        '子項目を持っていないものだけに絞り込む
                        lstPSItemData = lstPSItemData.FindAll(Function(x) x.ChildItemList.Count = 0)
                        For Each objPSItemData As clsPatStory_DocCommon_CW.PSItemData In lstPSItemData '項目分繰り返し
                            Dim strID As String = objPSItemData.ID
                            Dim strAllCapsText As String = clsUtil_CW.RemoveTextTag(objPSItemData.Text, False)

                            Dim lstText As List(Of String)
                            Select Case strID
                                Case "DOC_CLAIM"
                                    '請求の範囲項目は項番号を除いて1件とする
                                    strAllCapsText = Regex.Replace("" & strAllCapsText, "\s*" & Regex.Escape("【") & "\d+" & Regex.Escape("】") & "\s*", "")

                                    lstText = New List(Of String)
                                    lstText.Add(strAllCapsText)
                                Case Else
                                    '段落番号を持っているかで処理を分岐する。

                                    If blnIsHavingParaNo Then

                                        ' Whitespace before each bracketed paragraph number
                                        ' becomes a {{NL}} marker; for example, text1 followed by
                                        ' a space and 【0002】text2 becomes text1{{NL}}【0002】text2.
                                        strAllCapsText = Regex.Replace("" & strAllCapsText, "\s+(" & Regex.Escape("【") & "\d+" & Regex.Escape("】") & ")", "{{NL}}$1")
                                    Else
                                        '段落番号がない場合は、改行するように置換                                
                                        strAllCapsText = Regex.Replace("" & strAllCapsText, "[\r\n]+", "{{NL}}")
                                    End If

                                    Select Case strID
                                        ' These items are stored whole, so any {{NL}} markers
                                        ' inserted above remain in their stored text.
                                        Case "PATENT_DOC_NO", "NOT_PATENT_DOC_NO", "FIGURE", "SIGN"
                                            lstText = New List(Of String)
                                            lstText.Add(strAllCapsText)
                                        Case Else
                                            ' Splitting at the markers gives one row per
                                            ' paragraph; the example above gives text1 and
                                            ' 【0002】text2.
                                            lstText = Split(strAllCapsText, "{{NL}}").ToList

                                    End Select
                            End Select

                            For i As Integer = 0 To lstText.Count - 1
                                Dim intNo As Integer '項番
                                Select Case strID
                                    ' These items use the item's own number for every row they
                                    ' produce, or 0 when that number is not numeric.
                                    Case "DOC_CLAIM", "BIBLIOGRAPHY", "SIGN", "FIGURE_EXPLAIN"
                                        If objPSItemData.IsNumericNo Then
                                            intNo = objPSItemData.Number
                                        Else
                                            intNo = 0
                                        End If

                                    Case Else
                                        ' The 1-based position is the fallback number; in the
                                        ' split example, text1 has no bracketed number and gets 1.
                                        intNo = i + 1

                                        If blnIsHavingParaNo Then
                                            '行頭にある段落番号をDBデータにする。 

                                            '段落番号を数値(半角)として取得する
                                            Dim m As Match = Regex.Match("" & lstText(i), "^\s*" & Regex.Escape("【") & "(\d+)" & Regex.Escape("】"))
                                            If m.Success Then
                                                Dim strIntNo As String = clsUtil_CW.ConvNarrowChar("" & m.Groups(1).Value)
                                                If Integer.TryParse(strIntNo, intNo) = False Then
                                                    intNo = i + 1
                                                End If
                                            End If

                                            '行頭にある段落番号を除く
                                            lstText(i) = Regex.Replace("" & lstText(i), "^\s*" & Regex.Escape("【") & "\d+" & Regex.Escape("】") & "\n*", "")
                                        End If

                                        ' Removes a line made up entirely of a bracketed heading,
                                        ' which leaves it empty so the check below skips it.
                                        lstText(i) = Regex.Replace("" & lstText(i), "^\s*" & Regex.Escape("【") & ".+" & Regex.Escape("】") & "\s*$", "")
                                End Select
                                ' Empty segments, from stripped headings or blank splits, are not
                                ' stored.
                                If lstText(i) <> "" Then
                                    ' Claims are stored under their form ID CLAIM, the one the example search and NexC read.
                                    clsPatStory_DBCommon_CW.AddSpecDBData(objDB, intHeaderID, If(strID = "DOC_CLAIM", clsPatStory_Common_CW_BL.GetDocIDByDocTitleID(strID), strID), intNo, lstText(i))
                                End If
                            Next
                        Next

                        If Me.m_blnImportImgFile Then '図面イメージファイルを取り込むか?
                            '図面イメージファイルを取り込む

                            strImgFolderPath = CStr(clsPatStory_DBCommon_CW.GetSpecImgSubFolder(strBasePath, intHeaderID))
                            ' The header ID may be reused after the deletes above, so an existing
                            ' image folder for it is renamed aside rather than merged into.
                            If System.IO.Directory.Exists(strImgFolderPath) Then
                                '既にイメージが保存されているので退避する
                                strSrcDtTm = strImgFolderPath & "_"
                                If System.IO.Directory.Exists(strSrcDtTm) Then
                                    ' An older backup is deleted first because Directory.Move
                                    ' fails when the target already exists.
                                    System.IO.Directory.Delete(strSrcDtTm, True)
                                End If
                                System.IO.Directory.Move(strImgFolderPath, strSrcDtTm)
                            End If

                            '図面イメージをファイル基準パスに保存
                            For Each objDocDataImage As clsPatStory_DocCommon_CW.DocDataImage In objDocData.FigureDataList
                                If objDocDataImage.ExistImage Then
                                    ' Figures always use the Figure image and document types;
                                    ' table and other images take their own image type and a
                                    ' document type from GetImgDocType.
                                    Me.SaveImageData(objDB, strBasePath, objDocDataImage.Image.TempFile.FileName, intHeaderID, clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure, clsPatStory_DBCommon_CW.IMAGE_DOC_TYPE.Figure, clsUtil_CW.ConvNarrowChar(objDocDataImage.ImageNo))
                                End If
                            Next

                            '表(etc)イメージをファイル基準パスに保存
                            For Each objDocDataImage As clsPatStory_DocCommon_CW.DocDataImage In objDocData.TableEtcDataList
                                If objDocDataImage.ExistImage Then
                                    Dim imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE = objDocDataImage.Image.ImageType
                                    Me.SaveImageData(objDB, strBasePath, objDocDataImage.Image.TempFile.FileName, intHeaderID, objDocDataImage.Image.ImageType, Me.GetImgDocType(objDocDataImage.DocID), clsUtil_CW.ConvNarrowChar(objDocDataImage.ImageNo))
                                End If
                            Next

                        End If

                        'ここまで例外がおこらなければ文書ファイルデータをDBに書き込み
                        objDB.Commit()
                    Catch ex As Exception
                        '例外が起こったらロールバック
                        objDB.Rollback()

                        ' When a backup path was set, the folder is restored to its earlier
                        ' contents so that the files match the rolled-back rows.
                        If strImgFolderPath <> "" AndAlso strSrcDtTm <> "" Then
                            '前のフォルダを戻す
                            If System.IO.Directory.Exists(strImgFolderPath) Then
                                System.IO.Directory.Delete(strImgFolderPath, True)
                            End If
                            System.IO.Directory.Move(strSrcDtTm, strImgFolderPath)
                        End If

                        ' Temporary files are released here because the rethrow skips the Dispose
                        ' below; the outer catch then logs the error, sets the error message and
                        ' closes the dialog, and remaining files are not processed.
                        objDocData.Dispose() '実行一時フォルダを削除
                        Throw ex
                    Finally
                        ' After a commit the backup is no longer needed; after a rollback it has
                        ' already been moved back, so nothing is found to delete.
                        If strSrcDtTm <> "" Then
                            'フォルダの退避先がある場合は退避先を削除する
                            If System.IO.Directory.Exists(strSrcDtTm) Then
                                System.IO.Directory.Delete(strSrcDtTm, True)
                            End If
                        End If
                    End Try

                End If

                If Not objDocData Is Nothing Then
                    objDocData.Dispose() '実行一時フォルダを削除
                End If

                ' Counts every file, whether it was stored or failed to read.
                Me.m_intCnt += 1
            Next

            ' With m_intCnt now equal to the total, SetProgress shows the optimisation message,
            ' clears the file label and sets the bar to 100.
            Me.Invoke(New SetProgressDg(AddressOf SetProgress))


            ' Tells other code that the term database has changed.
            clsPatStory_DBCommon_CW.IsModifyTermDB = True 'ターム情報は更新された

            'DBの接続を切断
            objDB.DBDisConnect()
            ' Cleared so that the Finally block does not disconnect again.
            objDB = Nothing

            'DB最適化
            clsPatStory_DBCommon_CW.CompactDB()

            ' With any failed reads, the dialog closes with DialogResult still Cancel but with
            ' this message already set, so FormClosing keeps it.
            If intErrCnt > 0 Then
                'エラーがあった場合
                Me.m_strMsg = clsUtil_CW.GetStringFormat("{0}件中的{1}件文件，未能以文章数据读取", New String() {Me.m_intMaxCnt.ToString, intErrCnt.ToString})
            Else
                'エラーがなかった場合
                Me.m_strMsg = clsUtil_CW.GetStringFormat("{0}件{1}已完成。", New String() {Me.m_intMaxCnt.ToString, "例文文件读入"})
                ' OK is set only when every file was read. It is set on the form's thread, where a
                ' modal form may close at once.
                Me.Invoke(New Action(Sub() Me.DialogResult = Windows.Forms.DialogResult.OK))
            End If

            ' Runs on the form's thread and closes the form after the result has been set.
            Me.Invoke(docDelegate)
        Catch ex As Threading.ThreadAbortException
            'スレッドが中断された場合
            Exit Sub
        Catch ex As InvalidOperationException
            'Formクローズによるエラーの場合

            Exit Sub
        Catch ex As Exception
            clsLog_CW.WriteLog("dlgImportSpecDataFile_CW.ImportSpecDataFile", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

            ' The message is set before closing so that FormClosing does not replace it with the
            ' cancellation text.
            Me.m_strMsg = "因错误而中断处理。"
            ' Asynchronous, so the worker can reach its Finally and disconnect without waiting for
            ' the form to close.
            Me.BeginInvoke(docDelegate)
        Finally
            'DBの接続を切断
            If Not objDB Is Nothing Then
                ' Reached only when the work failed before the normal disconnect, because that
                ' path sets objDB to Nothing.
                objDB.DBDisConnect()
            End If

        End Try

    End Sub


    ''' <summary>
    ''' 図面イメージデータの保存処理
    ''' </summary>
    ''' <param name="objDB">MDB接続オブジェクト</param>
    ''' <param name="strBasePath">DBのファイル基準パス</param>
    ''' <param name="strImgFile">イメージの一時ファイルパス</param>
    ''' <param name="intHeaderID"></param>
    ''' <param name="imgType">イメージタイプ</param>
    ''' <param name="imgDocType">イメージ文書タイプ</param>
    ''' <param name="strImgNo"></param>
    ''' <remarks></remarks>
    Private Sub SaveImageData(ByVal objDB As clsDB_MDB_CW, ByVal strBasePath As String, ByVal strImgFile As String _
                              , ByVal intHeaderID As Integer, ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE _
                              , ByVal imgDocType As clsPatStory_DBCommon_CW.IMAGE_DOC_TYPE, ByVal strImgNo As String)

        '例）1_1_1.png
        Dim strFileFmt As String = "{0}_{1}_{2}.png"

        ' Image type, document type and image number joined by underscores; image type 2, document
        ' type 3 and number 4 give 2_3_4.png.
        Dim strImgFileName As String = clsUtil_CW.GetStringFormat(strFileFmt, New String() {CType(imgType, Integer).ToString, CType(imgDocType, Integer).ToString, strImgNo})

        '対象文書のイメージ登録(ファイル名を入れるだけ)
        System.IO.File.Copy(strImgFile, clsPatStory_DBCommon_CW.GetSpecImgPath(strBasePath, intHeaderID, strImgFileName, True))
        ' Copy without overwrite throws if the target file exists, which is why an existing image
        ' folder is moved aside before any images are saved.
        clsPatStory_DBCommon_CW.AddSpecImgDBData(objDB, intHeaderID, CType(imgType, Integer), CType(imgDocType, Integer), strImgNo, strImgFileName) '項目追加
    End Sub


    ''' <summary>
    ''' 文書のタイプIDを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetImgDocType(ByVal strDocID As String) As clsPatStory_DBCommon_CW.IMAGE_DOC_TYPE

        ' Any ID other than these two, including an empty one, is filed as a specification image.
        Select Case strDocID

            Case "CLAIM"

                Return clsPatStory_DBCommon_CW.IMAGE_DOC_TYPE.Claim

            Case "SUMMARY"

                Return clsPatStory_DBCommon_CW.IMAGE_DOC_TYPE.Summary

            Case Else

                Return clsPatStory_DBCommon_CW.IMAGE_DOC_TYPE.Specification

        End Select

    End Function

    ''' <summary>
    ''' 進捗表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetProgress()
        ' Builds the count text and a display name trimmed to fit the file label, then sets the
        ' bar from the finished count.
        Dim intPercentage As Integer '完了割合
        Dim strFileName As String = ""
        Dim strMsg As String

        ' The name is trimmed from the end, one character at a time, with two dots added before
        ' the extension until its measured width fits the label; the prefix counts toward the
        ' width and can be trimmed too.
        If Me.m_intCnt < Me.m_intMaxCnt Then
            strMsg = MSG_LABEL_FMT
            strMsg = clsUtil_CW.GetStringFormat(strMsg, New String() {(Me.m_intCnt + 1).ToString, Me.m_intMaxCnt.ToString})
            Dim strExtension As String = System.IO.Path.GetExtension(Me.m_strDispFile) '拡張子
            Dim strOrgFileName As String = clsUtil_CW.GetStringFormat("文件名：{0}", New String() {System.IO.Path.GetFileNameWithoutExtension(Me.m_strDispFile)})
            Dim intLabelWidth As Integer = Me.lblFileName.Width '幅を判定するためだけに作成しているのでサイズは何でもいい
            ' The bitmap exists only to provide a Graphics object for MeasureString.
            Using bmp As New Bitmap(intLabelWidth * 2, 100)
                Dim f As Font = lblFileName.Font
                For i As Integer = 0 To strOrgFileName.Length - 1
                    If i = 0 Then
                        strFileName = strOrgFileName
                    Else
                        '後ろを.で詰める
                        strFileName = Strings.Left(strOrgFileName, strOrgFileName.Length - i) & ".."
                    End If
                    strFileName &= strExtension
                    Using g As Graphics = Graphics.FromImage(bmp)
                        Dim intWidth As Integer = CInt(Math.Ceiling(g.MeasureString(strFileName, f).Width))
                        If intWidth <= intLabelWidth Then
                            Exit For
                        End If
                    End Using
                Next
            End Using
        Else
            strMsg = COMPACT_DB_MSG
        End If
        Me.lblMsg.Text = strMsg
        Me.lblFileName.Text = strFileName

        ' The division is in floating point and CInt rounds, so 1 of 3 gives 33 and 2 of 3 gives
        ' 67.
        intPercentage = CInt(Me.m_intCnt * 100 / Me.m_intMaxCnt)
        If intPercentage > 100 Then
            intPercentage = 100
        End If
        Me.pgb.Value = intPercentage
    End Sub

    ''' <summary>
    ''' 登録完了通知
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReportImportCompleted()
        ' Closing raises FormClosing, where a still-empty message gets the cancellation text.
        Me.Close()
    End Sub

End Class

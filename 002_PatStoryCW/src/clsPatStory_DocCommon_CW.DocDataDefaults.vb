' Brings a document dataset loaded from a saved zip file up to the current working layout, and
' builds the default bodies used when a document is created new. ConvertDataFromVer4_9 binds the
' working table fields to the dataset's tables and adds columns that older file versions lack. It
' runs the v4.0 data conversion, or loads images through LoadImageData and then runs the v4.3
' image conversion, on a worker thread when the file is old enough. It sets m_blnIsTokkyo before
' rebuilding the specification, claim, summary and application bodies with the *BaseText_Work
' builders, because those builders read it. The GetDefault*Body functions replace
' m_dtCommonDoc_Work with placeholder rows, render them through the same builders, and turn each
' placeholder into "&nbsp;".
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Ionic.Zip

Partial Public Class clsPatStory_DocCommon_CW

    Partial Public Class DocData
        Implements IDisposable

        '「新規作成」時に最初から作成される

        Private Function ConvertDataFromVer4_9(ByVal zip As ZipFile, ByVal ds As DataSet, ByVal verFile As Version, ByVal blnShowConvMsg As Boolean) As Boolean
            ' Returns False only when a conversion thread has set m_blnConvErr; otherwise it
            ' returns True after the tables, bodies and memo bundle have been rebuilt.
            Dim frmWait As frmWait_CW

            ' Becomes True once a background conversion has run; if the v4.0 conversion sets it,
            ' image loading from the zip below is skipped.
            Dim blnIsConv As Boolean
            Dim drTmp As DataRow

            Dim threadCDFV4_0 As Threading.Thread
            Dim threadCIFV4_3 As Threading.Thread

            frmWait = Nothing

            blnIsConv = False

            ' Tables are assigned by reference, so every column added below changes the dataset's
            ' own tables. COMMON_DOC, PATENT_INFO, APPLICANT_INFO and INVENTOR_INFO are read
            ' without a Contains check, while a missing AGENT_INFO, PRIORITY or PRIORITY_PARIS
            ' leaves that field as it was.
            m_dtCommonDoc_Work = ds.Tables("COMMON_DOC")

            m_dtPatentInfo_Work = ds.Tables("PATENT_INFO")
            m_dtApplicantInfo_Work = ds.Tables("APPLICANT_INFO")
            m_dtInventorInfo_Work = ds.Tables("INVENTOR_INFO")
            If ds.Tables.Contains("AGENT_INFO") Then
                m_dtAgentInfo_Work = ds.Tables("AGENT_INFO")
                ' AGENT_CONTACT_INFO is added whenever it is missing, whatever the file version.
                If m_dtAgentInfo_Work.Columns.Contains("AGENT_CONTACT_INFO") = False Then
                    m_dtAgentInfo_Work.Columns.Add("AGENT_CONTACT_INFO", GetType(String))
                End If
            End If
            If ds.Tables.Contains("PRIORITY") Then m_dtPriority_Work = ds.Tables("PRIORITY")
            If ds.Tables.Contains("PRIORITY_PARIS") Then m_dtPriority_Paris_Work = ds.Tables("PRIORITY_PARIS")

            'v4.9以降に追加されたカラムのチェック
            If m_dtPatentInfo_Work.Columns.Contains("LETTER_NO") = False Then
                ' LETTER_NO is added whatever the file version, so the later
                ' GetPatentInfo_Ver4_9("LETTER_NO") read finds the column.
                m_dtPatentInfo_Work.Columns.Add("LETTER_NO", GetType(String))
            End If

            ' The version checks add up: a 4.0 file passes every branch, and a 4.3 file skips the
            ' v4.0 conversion but still gets the 4.5 columns. Each Columns.Add is guarded by
            ' Contains because adding a duplicate column name throws.
            If verFile < m_verCurrentPSData Then
                If verFile < New Version(4, 1) Then
                    blnIsConv = True

                    ' The conversion runs on a worker thread while this thread shows the wait form
                    ' and repaints it and the owner with Update. Join then blocks until the worker
                    ' ends, so the forms only get the paints forced before Join.
                    threadCDFV4_0 = New Threading.Thread(AddressOf ConvertDataFromVer4_0)

                    If blnShowConvMsg = True Then
                        frmWait = New frmWait_CW(m_frmOwner)

                        frmWait.ShowMsg("转换旧版本的文档文件．．．", False)
                    End If

                    ' As a background thread, the conversion does not keep the process alive if
                    ' the application exits.
                    threadCDFV4_0.IsBackground = True

                    threadCDFV4_0.Start()

                    If blnShowConvMsg = True Then frmWait.Update()

                    If blnShowConvMsg = True AndAlso clsUtil_CW.IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()

                    threadCDFV4_0.Join()

                    If blnShowConvMsg = True Then frmWait.Close()

                    If blnShowConvMsg = True AndAlso clsUtil_CW.IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()

                    ' m_blnConvErr is checked only after Join, so it holds the worker's final
                    ' result.
                    If m_blnConvErr = True Then Return False
                End If

                'v4.2に係る追加処理
                If verFile < New Version(4, 2) Then
                    'v4.2以前になかったカラムの追加
                    If m_dtPatentInfo_Work.Columns.Contains("FEE_PAYMENT") = False Then
                        m_dtPatentInfo_Work.Columns.Add("FEE_PAYMENT", GetType(String))
                    End If
                    If m_dtPatentInfo_Work.Columns.Contains("FEE_ACCOUNT_NO") = False Then
                        m_dtPatentInfo_Work.Columns.Add("FEE_ACCOUNT_NO", GetType(String))
                    End If

                    'カラムの追加後、デフォルト値を登録
                    SetDefaultDtPatentInfo()
                    m_dtPatentInfo_Work.Rows(0).Item("FEE_PAYMENT") = GetDefaultFeeID()
                End If

                'v4.5に係る追加処理
                If verFile < New Version(4, 5) Then
                    '外国への権利化情報
                    If m_dtPatentInfo_Work.Columns.Contains("SPECIAL_NOTE") = False Then
                        m_dtPatentInfo_Work.Columns.Add("SPECIAL_NOTE", GetType(String))
                    End If
                    '国名
                    If m_dtApplicantInfo_Work.Columns.Contains("COUNTRY") = False Then
                        m_dtApplicantInfo_Work.Columns.Add("COUNTRY", GetType(String))
                    End If
                    '外国語氏名
                    If m_dtApplicantInfo_Work.Columns.Contains("APPLICANT_NAME_FOREIGN") = False Then
                        m_dtApplicantInfo_Work.Columns.Add("APPLICANT_NAME_FOREIGN", GetType(String))
                    End If
                    '外国語住所
                    If m_dtApplicantInfo_Work.Columns.Contains("APPLICANT_ADDRESS_FOREIGN") = False Then
                        m_dtApplicantInfo_Work.Columns.Add("APPLICANT_ADDRESS_FOREIGN", GetType(String))
                    End If
                    'FAX
                    If m_dtApplicantInfo_Work.Columns.Contains("APPLICANT_FAX") = False Then
                        m_dtApplicantInfo_Work.Columns.Add("APPLICANT_FAX", GetType(String))
                    End If
                End If
            End If

            '複合ドキュメント形式への移行に伴う変換処理
            If blnIsConv = False Then
                LoadImageData(zip, verFile)

                If verFile < New Version(4, 4) Then
                    blnIsConv = True
                    threadCIFV4_3 = New Threading.Thread(AddressOf ConvertImageFromVer4_3)

                    If blnShowConvMsg = True Then
                        frmWait = New frmWait_CW(m_frmOwner)

                        frmWait.ShowMsg("转换旧版本的文档文件．．．", False)
                    End If

                    threadCIFV4_3.IsBackground = True

                    threadCIFV4_3.Start()

                    If blnShowConvMsg = True Then frmWait.Update()

                    If blnShowConvMsg = True AndAlso clsUtil_CW.IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()

                    threadCIFV4_3.Join()

                    If blnShowConvMsg = True Then frmWait.Close()

                    If blnShowConvMsg = True AndAlso clsUtil_CW.IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()

                    If m_blnConvErr = True Then Return False
                End If
            End If

            'm_blnIsTokkyo の設定をデータの読み込み直後に移動(PATENT_INFOテーブルの読込み後）
            m_blnIsTokkyo = clsUtil_CW.ConvStrToBln(GetPatentInfo_Ver4_9("IS_TOKKYO", False))

            '明細書などの内容を格納
            SpecificationBody = GetSpecificationBaseText_Work()
            ' The bodies are rendered again from the working tables just bound, not taken from
            ' stored text.
            ClaimBody = GetClaimBaseText_Work()
            SummaryBody = GetSummaryBaseText_Work()
            ApplicationBody = GetApplicationBaseText_Work()

            'メモテーブルの追加情報のバンドル
            If Not m_dtMemo_Work Is Nothing Then
                ' The memo rows are collapsed into exactly five rows, keyed SPECIFICATION, CLAIM,
                ' SUMMARY, FIGURE and TABLE_ETC, in a clone with the same columns. This step is
                ' skipped when m_dtMemo_Work is Nothing.
                Dim dtMemoBdl As DataTable = m_dtMemo_Work.Clone

                '明細書等の要素ID・要素名管理用データテーブル（検索処理を省くため１件ものだがHashtableを利用）
                Dim htDoc As Hashtable = New Hashtable()

                Dim ary As DataRow()

                Dim strSpec As String = ""
                Dim strClaim As String = ""
                Dim strSummary As String = ""
                Dim strFigure As String = ""
                Dim strTableEtc As String = ""

                ' Maps each form ID to its display name for the current document type; the names
                ' become headings in the specification memo.
                ary = m_dtFormName.Select("IS_TOKKYO " &
                                                        clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(m_blnIsTokkyo), False))

                Dim strID As String
                Dim strName As String
                For i As Integer = 0 To ary.Length - 1
                    strID = "" & ary(i).Item("ID")
                    strName = "" & ary(i).Item("NAME")
                    ' Assigning by key overwrites, so if an ID repeats, the NAME of the last row
                    ' wins.
                    htDoc(strID) = strName
                Next

                Dim drNew As DataRow
                For Each drTmp In m_dtMemo_Work.Rows
                    strID = "" & drTmp.Item("ID")

                    ' A memo whose text trims to empty is dropped completely, with no heading and
                    ' no separator.
                    Dim strText As String = clsUtil_CW.TrimMultiLine("" & drTmp.Item("TEXT"))
                    If strText = "" Then Continue For

                    '公報のキー毎にメモ内容を別々に格納
                    Select Case strID
                        ' For these four IDs a later row replaces an earlier row's text instead of
                        ' appending to it.
                        Case "CLAIM"
                            strClaim = strText
                            Continue For
                        Case "SUMMARY"
                            strSummary = strText
                            Continue For
                        Case "FIGURE"
                            strFigure = strText
                            Continue For
                        Case "TABLE_ETC"
                            strTableEtc = strText
                            Continue For
                    End Select

                    '空データは改行を入れないためspecのサイズチェックを行っている
                    If strSpec <> "" Then strSpec = strSpec & vbCrLf

                    '種類名称を付与して表示（キーに該当する名称が無い場合は種別一切なしで表示）
                    Dim strMemoType As String = "" & htDoc(strID)
                    If strMemoType <> "" Then strSpec = strSpec & strMemoType & vbCrLf

                    strSpec = strSpec & strText
                Next

                ' All five rows are added in this fixed order even when their text is empty.
                drNew = dtMemoBdl.NewRow
                drNew.Item("ID") = "SPECIFICATION"
                drNew.Item("TEXT") = strSpec
                dtMemoBdl.Rows.Add(drNew)

                drNew = dtMemoBdl.NewRow
                drNew.Item("ID") = "CLAIM"
                drNew.Item("TEXT") = strClaim
                dtMemoBdl.Rows.Add(drNew)

                drNew = dtMemoBdl.NewRow
                drNew.Item("ID") = "SUMMARY"
                drNew.Item("TEXT") = strSummary
                dtMemoBdl.Rows.Add(drNew)

                drNew = dtMemoBdl.NewRow
                drNew.Item("ID") = "FIGURE"
                drNew.Item("TEXT") = strFigure
                dtMemoBdl.Rows.Add(drNew)

                drNew = dtMemoBdl.NewRow
                drNew.Item("ID") = "TABLE_ETC"
                drNew.Item("TEXT") = strTableEtc
                dtMemoBdl.Rows.Add(drNew)

                ' AcceptChanges marks the new rows Unchanged, so the bundled table does not appear
                ' edited.
                dtMemoBdl.AcceptChanges()

                m_dtMemo_Work = dtMemoBdl
            End If

            Return True
        End Function

        ''' <summary>
        ''' For each figure row and then each table-etc row, this extracts the referenced zip entry
        ''' to a new temp file. It reads the optional angle, format and cut-off columns, falling
        ''' back to defaults, then builds an ImageInfo and registers it.
        ''' </summary>
        Private Sub LoadImageData(ByVal zip As ZipFile, ByVal verFile As Version)
            Dim strUri As String

            Dim blnAllowCheckSign As Boolean

            Dim entryFigure As ZipEntry
            Dim entryTableEtc As ZipEntry

            Dim stmTmp As IO.FileStream

            Dim diNeed As clsPatStory_Common_CW_BL.IMAGE_ANGLE
            Dim daNeed As clsPatStory_Common_CW_BL.IMAGE_ANGLE

            Dim drTmp As DataRow

            Dim mftImageFormat As clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE
            Dim intCutOff As Integer

            Dim tmpImgInfo As clsPatStory_DocCommon_CW.ImageInfo

            Dim tmpFile As clsUtil_CW.TempFile

            Dim i As Integer
            For i = 0 To m_dtFigure_Work.Rows.Count - 1
                ' Format and cut-off are reset for each row so that a row without those columns
                ' does not inherit the previous row's values. tmpFile stays Nothing when
                ' IMAGE_FILE is empty, and ImageInfo is then built with Nothing.
                tmpFile = Nothing
                mftImageFormat = ImageInfo.IMAGE_FORMAT_TYPE.Auto
                intCutOff = 70
                drTmp = m_dtFigure_Work.Rows(i)
                strUri = "" & drTmp.Item("IMAGE_FILE")
                If strUri <> "" Then
                    entryFigure = zip.Item(clsPatStory_Common_CW_BL.ConvUriToZipPath(strUri))
                    tmpFile = New clsUtil_CW.TempFile("", False)
                    ' The stream is opened with Create, and Finally disposes it even if Extract
                    ' throws, so the temp file is closed before ImageInfo receives it.
                    stmTmp = New IO.FileStream(tmpFile.FileName, IO.FileMode.Create, IO.FileAccess.Write)
                    Try
                        entryFigure.Extract(stmTmp)
                    Finally
                        If stmTmp Is Nothing = False Then
                            stmTmp.Dispose()
                        End If
                    End Try
                End If
                ' Which columns exist depends on the file version: a missing angle column means
                ' Angle0, a missing KEY_ALLOW_CHECK_SIGN means True, and a missing format or
                ' cut-off keeps Auto and 70.
                If m_dtFigure_Work.Columns.Contains(KEY_DISPLAY_ANGLE) = True Then
                    diNeed = CInt(drTmp.Item(KEY_DISPLAY_ANGLE))
                Else
                    diNeed = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                End If
                If m_dtFigure_Work.Columns.Contains(KEY_DOC_ANGLE) = True Then
                    daNeed = CInt(drTmp.Item(KEY_DOC_ANGLE))
                Else
                    daNeed = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                End If
                If m_dtFigure_Work.Columns.Contains(KEY_ALLOW_CHECK_SIGN) = True Then
                    blnAllowCheckSign = clsUtil_CW.ConvStrToBln(CStr(drTmp.Item(KEY_ALLOW_CHECK_SIGN)))
                Else
                    blnAllowCheckSign = True
                End If
                If m_dtFigure_Work.Columns.Contains(KEY_IMAGE_FORMAT) = True Then
                    mftImageFormat = CInt(drTmp.Item(KEY_IMAGE_FORMAT))
                End If
                If m_dtFigure_Work.Columns.Contains(KEY_LUMINANCE_CUT_OFF) = True Then
                    intCutOff = CInt(drTmp.Item(KEY_LUMINANCE_CUT_OFF))
                End If

                tmpImgInfo = New ImageInfo(clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure, tmpFile, mftImageFormat, intCutOff, True)
                tmpImgInfo.DisplayAngle = diNeed
                tmpImgInfo.DocumentAngle = daNeed
                tmpImgInfo.AllowCheckSign = blnAllowCheckSign

                If m_dtFigure_Work.Columns.Contains("TEXT") = True Then
                    'v4.8より追加
                    tmpImgInfo.Text = "" & drTmp.Item("TEXT")
                End If

                ' Figures are registered under their IDX converted to a string.
                SetFigureImage(CStr(drTmp.Item("IDX")), tmpImgInfo)
            Next

            'v4.7より追加
            For i = 0 To m_dtTableEtc_Work.Rows.Count - 1
                ' Works like the figure loop, except that no allow-check-sign column is read and
                ' the image type is derived from the row's numeric ID through
                ' ConvTableEtcToImageType.
                tmpFile = Nothing
                mftImageFormat = ImageInfo.IMAGE_FORMAT_TYPE.Auto
                intCutOff = 70
                drTmp = m_dtTableEtc_Work.Rows(i)
                strUri = "" & drTmp.Item("IMAGE_FILE")
                If strUri <> "" Then
                    entryTableEtc = zip.Item(clsPatStory_Common_CW_BL.ConvUriToZipPath(strUri))
                    tmpFile = New clsUtil_CW.TempFile("", False)
                    stmTmp = New IO.FileStream(tmpFile.FileName, IO.FileMode.Create, IO.FileAccess.Write)
                    Try
                        entryTableEtc.Extract(stmTmp)
                    Finally
                        If stmTmp Is Nothing = False Then
                            stmTmp.Dispose()
                        End If
                    End Try
                End If
                If m_dtTableEtc_Work.Columns.Contains(KEY_DISPLAY_ANGLE) = True Then
                    diNeed = CInt(drTmp.Item(KEY_DISPLAY_ANGLE))
                Else
                    diNeed = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                End If
                If m_dtTableEtc_Work.Columns.Contains(KEY_DOC_ANGLE) Then
                    daNeed = CInt(drTmp.Item(KEY_DOC_ANGLE))
                Else
                    daNeed = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                End If
                If m_dtTableEtc_Work.Columns.Contains(KEY_IMAGE_FORMAT) Then
                    mftImageFormat = CInt(drTmp.Item(KEY_IMAGE_FORMAT))
                End If
                If m_dtTableEtc_Work.Columns.Contains(KEY_LUMINANCE_CUT_OFF) Then
                    intCutOff = CInt(drTmp.Item(KEY_LUMINANCE_CUT_OFF))
                End If

                tmpImgInfo = New ImageInfo(clsPatStory_Common_CW_BL.ConvTableEtcToImageType(CInt(drTmp.Item("ID"))), tmpFile, mftImageFormat, intCutOff, True)
                tmpImgInfo.DisplayAngle = diNeed
                tmpImgInfo.DocumentAngle = daNeed

                ' Rows from files older than 4.7 go through ConvertTableEtcDataFromVer4_6 with
                ' only ID and IDX; newer rows are registered with DOC_ID as well.
                If verFile < New Version(4, 7) Then
                    '旧バージョンからImportした場合
                    ConvertTableEtcDataFromVer4_6(CInt(drTmp.Item("ID")), CInt(drTmp.Item("IDX")), tmpImgInfo)
                Else
                    SetTableEtcImage(CStr(drTmp.Item("DOC_ID")), CInt(drTmp.Item("ID")), CStr(drTmp.Item("IDX")), tmpImgInfo)
                End If
            Next
        End Sub

        ''' <summary>
        ''' カラー画像をグレースケール画像に変換
        ''' </summary>
        ''' <param name="strTmpFile">カラー画像の一時ファイル</param>
        ''' <returns>グレースケール画像の一時ファイル</returns>
        ''' <remarks></remarks>
        Private Function ConvertTempImageToGrayScale(ByVal strTmpFile As String) As clsUtil_CW.TempFile
            ' Loads the image, scales it down when it is wider than 2677 or taller than 4015
            ' pixels while keeping its aspect ratio, converts it to grayscale and saves the result
            ' to a new temp file. It returns Nothing for an empty or non-existent path.
            Dim imgTmp As Bitmap
            Dim imgBuf As Bitmap

            Dim tmpFile As clsUtil_CW.TempFile

            Dim stmTmp As IO.MemoryStream

            Dim dblMagX As Double = 1
            Dim dblMagY As Double = 1
            Dim dblMagR As Double = 1

            If strTmpFile <> "" AndAlso IO.File.Exists(strTmpFile) = True Then
                imgTmp = New Bitmap(strTmpFile)

                If imgTmp.Size.Width > 2677 Then dblMagX = 2677 / imgTmp.Size.Width
                If imgTmp.Size.Height > 4015 Then dblMagY = 4015 / imgTmp.Size.Height

                If dblMagX < 1 OrElse dblMagY < 1 Then
                    ' The smaller ratio is used so that both limits hold. Example: 5354x3000 gives
                    ' dblMagX 0.5 and dblMagY 1, so the buffer becomes 2677x1500.
                    If dblMagX < dblMagY Then
                        dblMagR = dblMagX
                    Else
                        dblMagR = dblMagY
                    End If

                    imgBuf = New Bitmap(imgTmp, imgTmp.Size.Width * dblMagR, imgTmp.Size.Height * dblMagR)
                Else
                    ' A copy is made even when no scaling is needed, so imgBuf can always be
                    ' disposed separately from imgTmp.
                    imgBuf = New Bitmap(imgTmp)
                End If

                ' The source bitmap's resolution is passed in, so a scaled image keeps the
                ' original DPI values; imgTmp is disposed afterwards, which releases its hold on
                ' the source file.
                stmTmp = clsPatStory_Common_CW_BL.ConvImageToGrayScale(imgBuf, clsPatStory_Common_CW_BL.IMAGE_DEFAULT_LEVEL_GRAYSCALE, imgTmp.HorizontalResolution, imgTmp.VerticalResolution)

                imgBuf.Dispose()
                imgTmp.Dispose()

                tmpFile = clsPatStory_Common_CW_BL.SaveTempImage(stmTmp)

                Return tmpFile
            Else
                Return Nothing
            End If
        End Function

        Private Function GetApplicationBaseText_Work() As String
            ' Fills an ApplicationData from PATENT_INFO fields and the applicant, inventor, agent
            ' and priority tables, renders it and splits the result into paragraphs.
            Dim appData As New ApplicationData

            Dim blnFigure As Boolean
            Dim intFigureMax As Integer
            Dim blnIsTokkyo As Boolean

            With appData
                .IPC = GetPatentInfo_Ver4_9("IPC", True)
                .SeiriNo = GetPatentInfo_Ver4_9("SEIRI_NO", True)
                'v4.5に係る追加処理
                .SpecialNote = GetPatentInfo_Ver4_9("SPECIAL_NOTE", True)
                .SubmitDate = GetPatentInfo_Ver4_9("SUBMIT_DATE", False)
                'v4.2に係る追加処理
                .FeePaymentType = GetPatentInfo_Ver4_9("FEE_PAYMENT", False)
                .FeeAccountNo = GetPatentInfo_Ver4_9("FEE_ACCOUNT_NO", False)
                .LetterNos = GetPatentInfo_Ver4_9("LETTER_NO", True)
                .ApplicantInfoTable = m_dtApplicantInfo_Work
                .InventorInfoTable = m_dtInventorInfo_Work
                .AgentInfoTable = m_dtAgentInfo_Work
                .PriorityTable = m_dtPriority_Work
                .Priority_ParisTable = m_dtPriority_Paris_Work
            End With

            ' The figure flag comes from the in-memory figure list, while the count passed on is
            ' the number of COMMON_DOC rows whose GetImageType is OtherDoc.
            blnFigure = CType(m_lstImgFigure.Count > 0, Boolean)
            intFigureMax = (From drCommonDoc As DataRow In m_dtCommonDoc_Work.Rows
                            Where GetImageType(drCommonDoc) = clsPatStory_Common_CW_BL.IMAGE_TYPE.OtherDoc).Count

            ' IS_TOKKYO is read again from PATENT_INFO instead of from m_blnIsTokkyo; when called
            ' from ConvertDataFromVer4_9 both come from the same value, set just before.
            blnIsTokkyo = clsUtil_CW.ConvStrToBln(GetPatentInfo_Ver4_9("IS_TOKKYO", False))

            Return AutoSeparateParagraph(appData.GetApplicationText(blnIsTokkyo, blnFigure, intFigureMax), False, False)
        End Function

        ''' <summary>
        ''' 与えられたオブジェクトの定義上、基本となる願書文章を新規作成する
        ''' </summary>
        Private Function GetDefaultApplicationBody() As String
            ' Renders an empty ApplicationData as if figures were present, with a count of 1.
            Dim appData As New ApplicationData()
            Return AutoSeparateParagraph(appData.GetApplicationText(m_blnIsTokkyo, True, 1), False, False)
        End Function

        ''' <summary>
        ''' 新規作成時に雛形作成に必要な共通文書データを作成
        ''' </summary>
        Private Function GetDefaultSpecificationBody(Optional ByVal lstExceptionID As List(Of String) = Nothing) As String

            ' Leaves m_dtCommonDoc_Work replaced by a new three-column table holding one
            ' placeholder row per section, and it stays replaced after return.
            Dim strBuf As String

            m_dtCommonDoc_Work = New DataTable

            m_dtCommonDoc_Work.Columns.Add("ID", GetType(String))
            m_dtCommonDoc_Work.Columns.Add("IDX", GetType(Integer))
            m_dtCommonDoc_Work.Columns.Add("TEXT", GetType(String))
            m_dtCommonDoc_Work.AcceptChanges()

            With m_dtCommonDoc_Work.Rows
                .Add("FIELD", 0, "＠＃ＤＵＭＭＹ％＄")
                .Add("BACKGROUND", 0, "＠＃ＤＵＭＭＹ％＄")
                ' BIBLIOGRAPHY appears twice; the two rows differ only by IDX, the PatentDoc and
                ' NotPatentDoc values.
                .Add("BIBLIOGRAPHY", clsPatStory_Common_CW_BL.BIBLIOGRAPHY.PatentDoc, "＠＃ＤＵＭＭＹ％＄")
                .Add("BIBLIOGRAPHY", clsPatStory_Common_CW_BL.BIBLIOGRAPHY.NotPatentDoc, "＠＃ＤＵＭＭＹ％＄")
                .Add("SUBJECT", 0, "＠＃ＤＵＭＭＹ％＄")
                .Add("METHOD", 0, "＠＃ＤＵＭＭＹ％＄")
                .Add("EFFECT", 0, "＠＃ＤＵＭＭＹ％＄")
                .Add("FORM", 0, "＠＃ＤＵＭＭＹ％＄")
                .Add(KEY_SIGN, 0, "＠＃ＤＵＭＭＹ％＄")
            End With

            ' m_lstImgFigure is swapped for a list with a single figure "1" that has an empty file
            ' path while the text is built. Finally restores the caller's list even if building
            ' throws.
            Dim lstImgFigureMemory As List(Of DocDataImage) = m_lstImgFigure

            Try
                m_lstImgFigure = New List(Of DocDataImage)

                m_lstImgFigure.Add(New DocDataImage(CStr(1),
                                                    New ImageInfo(clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure, "", ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, True)))

                ' lstExceptionID is passed on so that keyword rows with those IDs are skipped.
                strBuf = GetSpecificationBaseText_Work(lstExceptionID)

            Finally
                m_lstImgFigure = lstImgFigureMemory

            End Try

            ' Each placeholder, together with any whitespace before it, becomes "&nbsp;".
            Return Regex.Replace("" & strBuf, "\s*" & Regex.Escape("＠＃ＤＵＭＭＹ％＄"), "&nbsp;")
        End Function

        ''' <summary>
        ''' 与えられたオブジェクト定義上、基本となる請求の範囲文書を新規作成する
        ''' </summary>
        Private Function GetDefaultClaimBody() As String

            ' Leaves m_dtCommonDoc_Work replaced by a single CLAIM placeholder row at IDX 1. The
            ' text returned is the fixed heading literal, which contains no placeholder, so the
            ' Replace leaves it as it is.
            Dim strBuf As String

            m_dtCommonDoc_Work = New DataTable

            m_dtCommonDoc_Work.Columns.Add("ID", GetType(String))
            m_dtCommonDoc_Work.Columns.Add("IDX", GetType(Integer))
            m_dtCommonDoc_Work.Columns.Add("TEXT", GetType(String))
            m_dtCommonDoc_Work.AcceptChanges()

            m_dtCommonDoc_Work.Rows.Add("CLAIM", 1, "＠＃ＤＵＭＭＹ％＄")

            strBuf = "权利要求书"

            Return Regex.Replace("" & strBuf, "\s*" & Regex.Escape("＠＃ＤＵＭＭＹ％＄"), "&nbsp;")
        End Function

        ''' <summary>
        ''' 与えられたオブジェクト定義上、基本となる要約書文書を新規作成する
        ''' </summary>
        Private Function GetDefaultSummaryBody() As String

            Dim strBuf As String

            ' Leaves m_dtCommonDoc_Work replaced by a single SUMMARY row at the Subject index, so
            ' the placeholder is rendered as the summary subject. If it survives PrepareText, it
            ' and the whitespace before it become "&nbsp;".
            m_dtCommonDoc_Work = New DataTable

            m_dtCommonDoc_Work.Columns.Add("ID", GetType(String))
            m_dtCommonDoc_Work.Columns.Add("IDX", GetType(Integer))
            m_dtCommonDoc_Work.Columns.Add("TEXT", GetType(String))
            m_dtCommonDoc_Work.AcceptChanges()

            m_dtCommonDoc_Work.Rows.Add("SUMMARY", clsPatStory_Common_CW_BL.SUMMARY.Subject, "＠＃ＤＵＭＭＹ％＄")

            strBuf = GetSummaryBaseText_Work()

            Return Regex.Replace("" & strBuf, "\s*" & Regex.Escape("＠＃ＤＵＭＭＹ％＄"), "&nbsp;")
        End Function

        Private Function GetSpecificationBaseText_Work(Optional ByVal lstExceptionID As List(Of String) = Nothing) As String
            ' Uses the first KEYWORD whose KEYWORD_TYPE is KEYTYPE_FIRSTLINE and whose ID is not
            ' in lstExceptionID; Nothing means nothing is excluded. With no match, FirstOrDefault
            ' yields Nothing and the result reduces to "".
            Dim strKeyword As String

            Dim strBuf As String

            strKeyword = (From drKeywordBuf As DataRow In m_dtDocKeyword.Rows
                          Where "" & drKeywordBuf.Item("KEYWORD_TYPE") = KEYTYPE_FIRSTLINE AndAlso
                                (lstExceptionID Is Nothing OrElse CBool(lstExceptionID.Contains("" & drKeywordBuf.Item("ID"))) = False)
                          Select CStr("" & drKeywordBuf.Item("KEYWORD"))).FirstOrDefault

            strBuf = strKeyword & vbLf

            ' Removes trailing whitespace, including the line feed just added: keyword "X" becomes
            ' "X\n" and then "X".
            strBuf = Regex.Replace("" & strBuf, "\s+$", "")

            Return AutoSeparateParagraph(strBuf, True, False)
        End Function

        Private Function GetClaimBaseText_Work() As String
            Dim aryRow() As DataRow

            Dim htDoc As Hashtable

            Dim strBuf As String
            Dim i As Integer

            ' Builds a heading line with the CLAIM name from DocNameHash, then a numbered claim
            ' tag and the PrepareText output for each CLAIM row in IDX order.
            htDoc = DocNameHash(m_blnIsTokkyo)

            strBuf = "【文件名】　" & htDoc("CLAIM") & vbLf
            aryRow = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("CLAIM", False), "IDX")
            For i = 0 To aryRow.Length - 1
                ' The claim number is the row's IDX value, not its position, so rows with IDX 1
                ' and 3 are tagged 1 and 3.
                strBuf = strBuf & "【权利要求" & aryRow(i).Item("IDX") & "】" & vbLf
                strBuf = strBuf & PrepareText(CStr(aryRow(i).Item("TEXT")), True) & vbLf
            Next

            ' Removes the line feed left after the last claim text.
            strBuf = Regex.Replace("" & strBuf, "\s+$", "")

            Return AutoSeparateParagraph(strBuf, False, False)
        End Function

        Private Function GetSummaryBaseText_Work() As String
            Dim aryRow() As DataRow

            Dim i As Integer

            Dim htDoc As Hashtable

            Dim strBuf As String

            Dim strSubjectBuf As String = ""
            Dim strFormularBuf As String = ""
            Dim intFigure As Integer = 0

            Dim strTmp As String

            ' Collects the subject, formula and selected figure from SUMMARY rows by IDX. A
            ' repeated IDX lets the later row win, and IDX values outside the three cases are
            ' ignored.
            htDoc = DocNameHash(m_blnIsTokkyo)

            aryRow = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SUMMARY", False), _
                                               "IDX")
            For i = 0 To aryRow.Length - 1
                Select Case CInt("" & aryRow(i).Item("IDX"))
                    Case clsPatStory_Common_CW_BL.SUMMARY.Subject
                        strSubjectBuf = clsPatStory_DocCommon_CW.PrepareText("" & aryRow(i).Item("TEXT"), False)
                    Case clsPatStory_Common_CW_BL.SUMMARY.FormuraOrChemicalFormula
                        strFormularBuf = clsPatStory_DocCommon_CW.PrepareText("" & aryRow(i).Item("TEXT"), False)
                    Case clsPatStory_Common_CW_BL.SUMMARY.FigureSelectionFigure
                        ' An empty or null figure text becomes 0 through NullToZero, and 0 later
                        ' means no figure.
                        intFigure = CInt(clsUtil_CW.NullToZero("" & aryRow(i).Item("TEXT")))
                End Select
            Next

            ' Output is a heading, then the subject and formula lines only when they are
            ' non-empty, then a fixed label and either "无" or "图" plus the number. Example:
            ' subject "S", no formula, figure 3 gives heading, S, label, "图3".
            strBuf = "摘要" & vbLf

            If strSubjectBuf <> "" Then strBuf = strBuf & strSubjectBuf & vbLf
            If strFormularBuf <> "" Then strBuf = strBuf & strFormularBuf & vbLf

            If intFigure = 0 Then
                strTmp = "无"
            Else
                strTmp = "图" & intFigure
            End If

            strBuf = strBuf & "摘要附图　" & vbLf & strTmp

            strBuf = Regex.Replace("" & strBuf, "\s+$", "")


            Return AutoSeparateParagraph(strBuf, False, False)
        End Function

        Private Function IsBodyEmpty(ByVal strBody As String) As Boolean
            ' Removes every "<...>" tag before trimming, so a body made only of markup, such as
            ' "<p></p>", is reduced to an empty string before TrimMultiLine runs.
            Return clsUtil_CW.TrimMultiLine(Regex.Replace("" & strBody, "<[^>]+>", "")) = ""
        End Function

    End Class

End Class

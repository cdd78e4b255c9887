' Loads a patent document into this DocData from one of two sources: a zip-based .psf file holding
' an XML DataSet, or any other file parsed as gazette text by clsDocText_CW. Either way, the four
' section bodies (application, specification, claims, summary) are filled through m_dicDocInfo,
' and figure and table-etc. images go into m_lstImgFigure and m_lstImgTableEtc. After loading, the
' patent/utility-model type is derived and the source file of each non-empty section is recorded.
' The remaining methods act on that shared state: they copy the data, add or find images (by image
' number for figures, by document ID, ID and number for tables), renumber claim markers, and build
' per-section data objects.
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Windows.Forms
Imports Ionic.Zip
Imports AddInDBMng_CW.clsPatStory_Exception_CW
Imports AddInDBMng_CW.clsConst_CW
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL

Partial Public Class clsPatStory_DocCommon_CW

#Region "クラス"

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     論理編集しない文書データ項目 </summary>
    ''' --------------------------------------------------------------------------------
    Partial Public Class DocData
        Implements IDisposable

#Region "公開メソッド"

        '''=========================================================================================
        ''' <summary>
        '''     データ読込(PSファイル、公報テキストファイル)</summary>
        ''' <param name="strFile">読込ファイル(初期値："")</param>
        ''' <param name="blnShowConvMsg">読込完了メッセージの出力可否</param>
        ''' <param name="blnReqImage">図画像も読み込むか</param>
        ''' <param name="blnCheckDoc">読み込みデータをチェックするか</param>
        ''' <param name="blnIsGrayScale">グレースケール設定</param>
        ''' <param name="blnKeepAttrTag">属性タグを削除しないかどうか</param>
        '''=========================================================================================
        Public Sub LoadData(Optional ByVal strFile As String = "",
                            Optional ByVal blnShowConvMsg As Boolean = True,
                            Optional ByVal blnReqImage As Boolean = True,
                            Optional ByVal blnCheckDoc As Boolean = True,
                            Optional ByVal blnIsGrayScale As Boolean = False,
                            Optional ByVal blnKeepAttrTag As Boolean = False,
                            Optional ByVal blnCheckFigImgID As Boolean = False
                           )
            ' dts receives the whole XML DataSet extracted from the zip; dr, strIdx, intID and
            ' strAreaDocID are reused by the area loops below.
            Dim dts As New DataSet
            Dim dr As DataRow
            Dim strIdx As String
            Dim intID As Integer
            Dim strAreaDocID As String
            Try
                ' 初期設定
                SetInit()
                Dim blnIsModified As Boolean = False
                ' Per-load state is reset here so that a second LoadData on the same instance does
                ' not inherit the previous conversion-error flag, checker, memo table, patent name
                ' or read-only flag.
                m_blnConvErr = False
                m_dtc = Nothing
                ' A DataCheck exists only when blnCheckDoc is True; otherwise m_dtc stays Nothing
                ' and is passed as Nothing to GetDocData in the text-file branch.
                If blnCheckDoc Then
                    m_dtc = New DataCheck(True)
                End If
                m_dtMemo_Work = Nothing
                m_strOriginalPatentName = ""
                m_blnReadOnly = False

                ' 引数チェック
                If strFile = "" Then
                    ' An empty path returns quietly after the reset, without setting
                    ' m_blnCancelled; because this exit is inside Try, the Finally still clears
                    ' IsModified.
                    Exit Sub
                End If
                ' A missing file raises FileNotFoundException, which the outer Catch turns into
                ' m_blnCancelled = True and, if allowed, an error message.
                If Not File.Exists(strFile) Then
                    Throw New clsPatStory_Exception_CW.FileNotFoundException(
                                clsUtil_CW.GetStringFormat("未发现文件。" & vbCrLf & "（{0}）", {strFile}))
                End If
                ' Repainting the owner form before a possibly long load only happens when messages
                ' are enabled and the form is still open.
                If blnShowConvMsg Then
                    'フォームが閉じていない場合にのみ Update する
                    If Not clsUtil_CW.IsFormClosed(m_frmOwner) Then
                        m_frmOwner.Update()
                    End If
                End If

                ' Both sides are lowercased, so ".PSF" or ".Psf" also take the PS branch; every
                ' other extension, including none, is treated as a gazette text file.
                Select Case LCase(Path.GetExtension(strFile))
                    Case LCase(".psf")       'PSファイルの場合
                        ' PSファイルの読み込み専用属性を調べ、設定されていた場合は属性をリセットしてテンポラリフォルダにコピー後ここで使用
                        Dim attributes As FileAttributes = File.GetAttributes(strFile)
                        ' m_blnReadOnly is used three more times: it redirects reading to a
                        ' temporary copy, it causes that copy to be deleted in Finally, and it
                        ' blocks SaveData below.
                        m_blnReadOnly = ((attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly)
                        Dim strWorkFile As String
                        If m_blnReadOnly Then
                            ' GetTempFileName already creates an empty file, which is why the copy
                            ' passes overwrite True; clearing ReadOnly on the copy leaves the
                            ' original file's attributes untouched.
                            strWorkFile = Path.GetTempFileName
                            File.Copy(strFile, strWorkFile, True)
                            attributes = attributes And Not FileAttributes.ReadOnly
                            File.SetAttributes(strWorkFile, attributes)
                        Else
                            strWorkFile = strFile
                        End If

                        ' curVers is declared outside the inner Try so the version checks after it
                        ' can see it; any failure before it is assigned is rethrown, so those
                        ' checks never run with Nothing.
                        Dim curVers As Version = Nothing
                        Try
                            Using zip As ZipFile = ZipFile.Read(strWorkFile)
                                ' The data entry is extracted into memory and rewound to position
                                ' 0, because Extract leaves the stream at its end and ReadXml
                                ' would otherwise read nothing. ReadSchema lets the schema
                                ' embedded in the XML define the tables and column types.
                                Dim zedat As ZipEntry = zip(PAT_STORY_DATA_URI)
                                Using ms As New MemoryStream
                                    zedat.Extract(ms)
                                    ms.Seek(0, SeekOrigin.Begin)

                                    'Zipファイルから取得したデータを一旦Dataset内に保存
                                    dts.ReadXml(ms, XmlReadMode.ReadSchema)
                                End Using

                                ' バージョン情報
                                Dim dtVers As DataTable = dts.Tables(TABLE_VERSION)
                                ' The version comes from the first row of the version table. For
                                ' example, major 4 and minor 9 give Version(4,9), which is below
                                ' 5.0 and takes the conversion path.
                                dr = dtVers.Rows(0)
                                curVers = New Version(CInt(dr(COL_MAJOR)), CInt(dr(COL_MINOR)))

                                ' 参照用データセット構築
                                m_dtFigure_Work = dts.Tables(TABLE_FIGURE)
                                m_dtTableEtc_Work = dts.Tables(TABLE_TABLE_ETC)
                                If dts.Tables.Contains(TABLE_MEMO) Then
                                    m_dtMemo_Work = dts.Tables(TABLE_MEMO)
                                End If
                                Dim dt As DataTable = Nothing
                                If dts.Tables.Contains(TABLE_FIGURE_SIGN_AREAS) Then
                                    dt = dts.Tables(TABLE_FIGURE_SIGN_AREAS)
                                End If
                                Dim dtTable As DataTable = Nothing
                                If dts.Tables.Contains(TABLE_TABLE_ETC_TEXT_AREAS) Then
                                    dtTable = dts.Tables(TABLE_TABLE_ETC_TEXT_AREAS)
                                End If

                                ' 文書データ群設定
                                If curVers < New Version(5, 0) Then 'バージョン5.0未満の場合
                                    ' 旧フォーマットデータ変換
                                    If Not ConvertDataFromVer4_9(zip, dts, curVers, blnShowConvMsg) Then
                                        Throw New FileNotAvailableException(
                                                        clsUtil_CW.GetStringFormat("文件格式不正确。" & vbCrLf & "（{0}）", {strFile}))
                                    End If

                                Else
                                    ' データ群設定
                                    Dim dtb As DataTable = dts.Tables(TABLE_DOC_BODY)
                                    For Each drBody As DataRow In dtb.Rows             ' 文書データ
                                        Dim strDocID As String = "" & drBody(COL_ID)
                                        Dim strBody As String = "" & drBody(COL_TEXT)
                                        If m_dicDocInfo.ContainsKey(strDocID) Then
                                            ' 文書データ設定、本文を置換しておく
                                            Dim docinfo As DocInfo = m_dicDocInfo.Item(strDocID)
                                            docinfo.Body = strBody
                                        End If
                                    Next drBody

                                    ' 画像設定
                                    LoadImageData(zip, curVers)
                                End If

                                ' 符号領域設定
                                If dt IsNot Nothing Then
                                    Dim strSign As String
                                    For i As Integer = 0 To dt.Rows.Count - 1
                                        dr = dt.Rows(i)
                                        With dr
                                            strIdx = "" & .Item(COL_IDX)
                                            Dim imgFigure As DocDataImage
                                            imgFigure = m_lstImgFigure.Find(Function(d As DocDataImage) d.ImageNo = strIdx)
                                            If imgFigure IsNot Nothing Then
                                                strSign = "" & .Item(KEY_SIGN)
                                                Dim fsa As FigureSignAreas
                                                fsa = imgFigure.Image.FigureSignAreaList.Find(Function(f As FigureSignAreas) f.Sign = strSign)
                                                If fsa Is Nothing Then
                                                    fsa = New FigureSignAreas(strSign, {})
                                                    imgFigure.Image.FigureSignAreaList.Add(fsa)
                                                End If
                                                fsa.SignAreaList.Add(New Rectangle(CInt(.Item("X")),
                                                                                   CInt(.Item("Y")),
                                                                                   CInt(.Item(KEY_WIDTH)),
                                                                                   CInt(.Item(KEY_HEIGHT))))
                                            End If
                                        End With
                                    Next i
                                End If
                                ' Table-etc. text areas are matched on document ID, ID and image
                                ' number together. The same ID value also selects the area type in
                                ' the Select Case, so an image's ID doubles as its area kind.
                                If dtTable IsNot Nothing Then
                                    Dim strText As String
                                    For i As Integer = 0 To dtTable.Rows.Count - 1
                                        dr = dtTable.Rows(i)
                                        With dr
                                            strAreaDocID = CStr(.Item(COL_DOC_ID))
                                            intID = CInt(.Item(COL_ID))
                                            strIdx = "" & .Item(COL_IDX)
                                            Dim imgText As DocDataImage
                                            imgText = m_lstImgTableEtc.Find(Function(d As DocDataImage) d.DocID = strAreaDocID AndAlso
                                                                                                        d.ID = intID AndAlso
                                                                                                        d.ImageNo = strIdx)
                                            If imgText IsNot Nothing Then
                                                Select Case intID
                                                    ' Exponent rows always add a new FigureSignAreas,
                                                    ' even when the text repeats, so each row becomes
                                                    ' its own entry with exactly one rectangle. The
                                                    ' optional columns are read only if the table has
                                                    ' them; otherwise the properties keep their
                                                    ' defaults.
                                                    Case ENM_TBL_ETC_AREA_TYPE.Exponent
                                                        strText = "" & .Item(COL_TEXT)
                                                        Dim fsa As New FigureSignAreas(strText, {})
                                                        imgText.Image.FigureSignAreaList.Add(fsa)
                                                        fsa.Exponent = "" & .Item(KEY_EXPONENT)
                                                        fsa.Unit = "" & .Item(KEY_UNIT)
                                                        If dtTable.Columns.Contains(KEY_KEYWORD) Then
                                                            fsa.KeyWord = "" & .Item(KEY_KEYWORD)
                                                        End If
                                                        If dtTable.Columns.Contains(KEY_EXCEPTWORD) Then
                                                            fsa.ExceptWord = "" & .Item(KEY_EXCEPTWORD)
                                                        End If
                                                        If dtTable.Columns.Contains(KEY_SAME_PARA_ON_COL) Then
                                                            fsa.SameParaOnCol = clsUtil_CW.ConvStrToBln(CStr(.Item(KEY_SAME_PARA_ON_COL)))
                                                        End If
                                                        If dtTable.Columns.Contains(KEY_SAME_PARA_ON_ROW) Then
                                                            fsa.SameParaOnRow = clsUtil_CW.ConvStrToBln(CStr(.Item(KEY_SAME_PARA_ON_ROW)))
                                                        End If
                                                        If dtTable.Columns.Contains(KEY_TARGET_IDX) Then
                                                            fsa.TargetIndex = CInt(.Item(KEY_TARGET_IDX))
                                                        End If
                                                        fsa.SignAreaList.Add(New Rectangle(CInt(.Item("X")),
                                                                                       CInt(.Item("Y")),
                                                                                       CInt(.Item(KEY_WIDTH)),
                                                                                       CInt(.Item(KEY_HEIGHT))))
                                                    ' SignArea rows behave like figure sign areas: rows
                                                    ' with the same text on the same image merge into
                                                    ' one entry that collects several rectangles.
                                                    Case ENM_TBL_ETC_AREA_TYPE.SignArea

                                                        strText = "" & .Item(COL_TEXT)
                                                        Dim fsa As FigureSignAreas =
                                                                            imgText.Image.FigureSignAreaList.Find(Function(f As FigureSignAreas) f.Sign = strText)
                                                        If fsa Is Nothing Then
                                                            fsa = New FigureSignAreas(strText, {})
                                                            imgText.Image.FigureSignAreaList.Add(fsa)
                                                        End If
                                                        fsa.SignAreaList.Add(New Rectangle(CInt(.Item("X")),
                                                                                           CInt(.Item("Y")),
                                                                                           CInt(.Item(KEY_WIDTH)),
                                                                                           CInt(.Item(KEY_HEIGHT))))
                                                End Select
                                            End If
                                        End With
                                    Next i
                                End If
                            End Using
                        Catch ex As UnauthorizedAccessException
                            ' Access denial gets its own message. Every other failure becomes the
                            ' format error: a missing entry or table, a non-numeric cell, a failed
                            ' old-format conversion. Both are FileNotAvailableException, which the
                            ' outer Catch handles.
                            Throw New FileNotAvailableException(
                                            clsUtil_CW.GetStringFormat("对文件的访问被拒绝。" & vbCrLf & "（{0}）", {strFile}))
                        Catch ex As Exception
                            Throw New FileNotAvailableException(
                                            clsUtil_CW.GetStringFormat("文件格式不正确。" & vbCrLf & "（{0}）", {strFile}))
                        Finally
                            ' The temporary copy is removed whether reading succeeded or not. When
                            ' the file is not read-only, strWorkFile is the original and nothing
                            ' is deleted.
                            If m_blnReadOnly Then
                                File.Delete(strWorkFile)
                            End If
                        End Try
                        ' The PS file name is recorded only after the zip was read without an
                        ' exception.
                        m_strPSFileName = strFile
                        ' For data below version 4.8, both image lists are rebuilt without any
                        ' entry that is Nothing, has no image, or lacks either resolution value.
                        If curVers < New Version(4, 8) Then
                            m_lstImgFigure = (From l As DocDataImage In m_lstImgFigure _
                                                       Where l IsNot Nothing AndAlso
                                                             l.Image IsNot Nothing AndAlso
                                                             l.Image.m_resolutionX IsNot Nothing AndAlso
                                                             l.Image.m_resolutionY IsNot Nothing _
                                              ).ToList
                            m_lstImgTableEtc = (From l As DocDataImage In m_lstImgTableEtc _
                                                       Where l IsNot Nothing AndAlso
                                                             l.Image IsNot Nothing AndAlso
                                                             l.Image.m_resolutionX IsNot Nothing AndAlso
                                                             l.Image.m_resolutionY IsNot Nothing _
                                              ).ToList
                        End If

                        ' テータバージョンアップ
                        If blnIsModified And Not m_blnReadOnly Then
                            ' Data is written back to the original path only when flagged as
                            ' modified and the source is not read-only.
                            SaveData(strFile)
                        End If

                        ' メモ登録
                        If m_dtMemo_Work IsNot Nothing Then
                            ' Memo rows go into m_htDocMemo keyed by ID text; a repeated ID
                            ' overwrites the earlier text, because setting Item on the table adds
                            ' or replaces.
                            For i As Integer = 0 To m_dtMemo_Work.Rows.Count - 1
                                dr = m_dtMemo_Work.Rows(i)
                                m_htDocMemo.Item("" & dr(COL_ID)) = "" & dr(COL_TEXT)
                            Next i
                        End If

                        '属性タグを保持しない場合は本文の属性タグを削除する
                        If blnKeepAttrTag = False Then
                            ' Attribute tags are stripped only in the PS branch, and only when
                            ' blnKeepAttrTag is False; the text branch strips image tags from its
                            ' bodies instead.
                            Me.ApplicationBody = RemoveAttrTag(Me.ApplicationBody)
                            Me.SpecificationBody = RemoveAttrTag(Me.SpecificationBody)
                            Me.ClaimBody = RemoveAttrTag(Me.ClaimBody)
                            Me.SummaryBody = RemoveAttrTag(Me.SummaryBody)
                        End If

                    Case Else   '公報テキストファイルの場合
                        ' The text parser receives blnCheckFigImgID and is disposed at End Using.
                        ' Each section body has its image tags removed and is auto-split into
                        ' paragraphs before being stored; only the specification passes True as
                        ' the first flag of AutoSeparateParagraph.
                        Using docText As New clsDocText_CW(blnCheckFigImgID)
                            docText.GetDocData(m_frmOwner, strFile, blnReqImage, True, m_dtc, blnShowConvMsg, True, True)
                            SetDocBody(DOC_ID_APPLICATION, AutoSeparateParagraph(RemoveImgTag(docText.ApplicationText(True)), False, False), True)         ' 出願書類添付本文写し
                            SetDocBody(DOC_ID_SPECIFICATION, AutoSeparateParagraph(RemoveImgTag(docText.SpecificationText(True)), True, False), True)     ' 明細書本文
                            SetDocBody(DOC_ID_CLAIM, AutoSeparateParagraph(RemoveImgTag(docText.ClaimText(True)), False, False), True)           ' 特許請求の範囲本文
                            SetDocBody(DOC_ID_SUMMARY, AutoSeparateParagraph(RemoveImgTag(docText.SummaryText(True)), False, False), True)        ' 要約本文
                            m_strDocNo = docText.DocumentNo
                            m_strOriginalPatentName = docText.PatentName
                            Me.m_fdc = docText.FigureDocCheckResult
                            ' Figure images are taken over only when the parser returned no figure
                            ' check result. When m_fdc is set, the figure list stays empty, yet
                            ' the figure source file is still recorded below. Table-etc. images
                            ' are always taken over.
                            If Me.m_fdc Is Nothing Then
                                For Each img As DocDataImage In docText.FigureImgList
                                    SetFigureImage(img.ImageNo, img.Image)
                                Next img
                            End If
                            For Each img As DocDataImage In docText.TableEtcImgList
                                With img
                                    SetTableEtcImage(.DocID, .ID, .ImageNo, .Image)
                                End With
                            Next img
                        End Using
                End Select

                'データから特許/実案の判定
                Dim enmTokJitType As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None
                ' The type is merged across all four sections, starting from None. The document
                ' counts as a patent when the merged result is TokkyoOnly or None; any other
                ' merged value sets m_blnIsTokkyo to False.
                Dim ah As ApplicationData = GetApplicationData()
                enmTokJitType = MargeTokuJitsuType(enmTokJitType, ah.TokuJitsuType)
                Dim sah As SpecificationData = GetSpecificationData()
                enmTokJitType = MargeTokuJitsuType(enmTokJitType, sah.TokuJitsuType)
                Dim chj As ClaimData = GetClaimData()
                enmTokJitType = MargeTokuJitsuType(enmTokJitType, chj.TokuJitsuType)
                Dim sum As SummaryData = GetSummaryData()
                enmTokJitType = MargeTokuJitsuType(enmTokJitType, sum.TokuJitsuType)
                m_blnIsTokkyo = (enmTokJitType = TOKU_JITSU_TYPE.TokkyoOnly OrElse enmTokJitType = TOKU_JITSU_TYPE.None)

                ' 出願書類添付本文、明細書、特許請求の範囲、要約、図にデータがある場合は読み込み元として設定
                If ApplicationBody <> "" Then
                    ' A section's source file is set only when that section has text after
                    ' loading; for empty sections the existing value is left unchanged here.
                    m_strFile_Application = strFile
                End If
                If SpecificationBody <> "" Then
                    m_strFile_Specification = strFile
                End If
                If ClaimBody <> "" Then
                    m_strFile_Claim = strFile
                End If
                If SummaryBody <> "" Then
                    m_strFile_Summary = strFile
                End If
                ' Figures count as loaded if any figure image exists or a figure check result was
                ' kept from the text parser.
                If m_lstImgFigure.Count > 0 OrElse m_fdc IsNot Nothing Then
                    m_strFile_Figure = strFile
                End If

            Catch ex As clsPatStory_Exception_CW.FileNotFoundException
                ' Only these two exception types are handled, by cancelling and optionally showing
                ' a message; any other exception, such as one raised by the text parser or the
                ' type derivation, reaches the caller.
                m_blnCancelled = True
                If blnShowConvMsg Then
                    clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon_CW.DocData.LoadData", ex)
                End If
            Catch ex As clsPatStory_Exception_CW.FileNotAvailableException
                m_blnCancelled = True
                If blnShowConvMsg Then
                    clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon.DocData_CW.LoadData", ex)
                End If
            Finally
                ' Even after an early exit or an error, the loaded data counts as unmodified.
                Me.IsModified = False
            End Try
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     文書データのコピーを作成する </summary>
        ''' --------------------------------------------------------------------------------
        Public Function Copy() As DocData
            ' The copy takes the four bodies through their properties and appends each image's
            ' Copy(False) result to the new lists. Memo text, file names and flags are not
            ' transferred by this method.
            Dim res As New DocData(m_frmOwner, "", True, True, True, False, False, False)
            res.ApplicationBody = Me.ApplicationBody
            res.SpecificationBody = Me.SpecificationBody
            res.ClaimBody = Me.ClaimBody
            res.SummaryBody = Me.SummaryBody
            For j As Integer = 0 To m_lstImgFigure.Count - 1
                Dim e As DocDataImage = m_lstImgFigure(j)
                res.FigureDataList.Add(e.Copy(False))
            Next j
            For j As Integer = 0 To m_lstImgTableEtc.Count - 1
                Dim e As DocDataImage = m_lstImgTableEtc(j)
                res.TableEtcDataList.Add(e.Copy(False))
            Next j
            Return res
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     読込データ文書本文設定 </summary>
        ''' <param name="strDocID">文書ID</param>
        ''' <param name="strBody">基本本文</param>
        ''' <param name="strDispBody">表示本文</param>
        ''' --------------------------------------------------------------------------------
        Public Sub SetLoadedDocBody(ByVal strDocID As String,
                                    ByVal strBody As String,
                                    ByVal strDispBody As String
                                    )
            ' Unknown document IDs are ignored. The base body is stored only on the first call for
            ' a section, so later calls keep the original for change checks; the display body goes
            ' to the undo buffer on every call.
            If m_dicDocInfo.ContainsKey(strDocID) Then
                ' データ設定
                Dim doci As DocInfo = m_dicDocInfo.Item(strDocID)
                ' 公報テキストファイルから読み込む場合も基本本文が変わっていないかをチェックするため、基本本文を保持しておく
                If doci.SetDefaultFormData = False Then
                    doci.Body_BeforeEdit = strBody
                    doci.SetDefaultFormData = True
                End If
                doci.SetUndoBuffer(strDispBody, "", True)
            End If

        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     図画像の設定 </summary>
        ''' <param name="strNo">図No</param>
        ''' <param name="img">図イメージ情報</param>
        ''' --------------------------------------------------------------------------------
        Public Sub SetFigureImage(ByVal strNo As String, ByVal img As ImageInfo)
            ' Works as an upsert by image number: an existing entry keeps its place in the list
            ' and only its image is replaced, while a new number is appended at the end.
            Dim imgData As DocDataImage = m_lstImgFigure.Find(Function(d As DocDataImage) d.ImageNo = strNo)
            If imgData Is Nothing Then
                m_lstImgFigure.Add(New DocDataImage(strNo, img))
            Else
                imgData.Image = img
            End If
        End Sub

        ''' <summary>
        ''' Same upsert for table-etc. images, but an entry matches only when document ID, ID and
        ''' image number all agree.
        ''' </summary>
        Public Sub SetTableEtcImage(ByVal strDoc As String, ByVal intID As Integer, ByVal strNo As String, ByVal img As ImageInfo)
            Dim imgData As DocDataImage = m_lstImgTableEtc.Find(Function(d As DocDataImage) d.DocID = strDoc AndAlso
                                                                                            d.ID = intID AndAlso
                                                                                            d.ImageNo = strNo)
            If imgData Is Nothing Then
                m_lstImgTableEtc.Add(New DocDataImage(strDoc, intID, strNo, img))
            Else
                imgData.Image = img
            End If
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     図画像の取得 </summary>
        ''' <param name="strNo">図No</param>
        ''' <returns>イメージ情報</returns>
        ''' --------------------------------------------------------------------------------
        Public Function GetFigureImage(ByVal strNo As String) As DocDataImage
            ' Returns Nothing when no figure has that number; with duplicate numbers, the first
            ' match in list order wins.
            GetFigureImage = m_lstImgFigure.Find(Function(d As DocDataImage) d.ImageNo = strNo)
        End Function

        Public Function GetTableEtcImage(ByVal strDoc As String, ByVal intID As Integer, ByVal strNo As String) As DocDataImage
            ' Returns Nothing unless document ID, ID and image number all match an entry.
            GetTableEtcImage = m_lstImgTableEtc.Find(Function(d As DocDataImage) d.DocID = strDoc AndAlso
                                                                                 d.ID = intID AndAlso
                                                                                 d.ImageNo = strNo)
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     明細書を除き、請求項に登録されている請求項No(【权利要求NN】)をリセットする </summary>
        ''' --------------------------------------------------------------------------------
        Public Sub ResetClaimNo()
            Dim strText As String = Me.ClaimBody
            ' A Nothing claim body is searched as an empty string, so it yields no matches.
            Dim matchs As MatchCollection = Regex.Matches("" & strText, "【权利要求(\d+)】")
            ' Each pair holds the zero-based position and the text of the digits inside a 【权利要求N】
            ' marker, in order of appearance.
            Dim li As List(Of KeyValuePair(Of Integer, String)) =
                        (From m As System.Text.RegularExpressions.Match In matchs Order By m.Index _
                         Select New KeyValuePair(Of Integer, String)(m.Groups(1).Index, m.Groups(1).ToString)).ToList
            ' Markers are renumbered 1..n from the last one backwards, so each replacement cannot
            ' shift the positions of the markers before it. Example: in "【权利要求5】A【权利要求12】B", "12"
            ' at index 13 becomes "2" via Left(13) and Mid(16), then "5" at index 5 becomes "1".
            For i As Integer = li.Count - 1 To 0 Step -1
                Dim pair As KeyValuePair(Of Integer, String) = li(i)
                ' Left takes the zero-based index as a length, and Mid is one-based, hence the +1
                ' after the old digits.
                strText = Left(strText, pair.Key) & (i + 1).ToString &
                          Mid(strText, pair.Key + pair.Value.Length + 1)
            Next i

            Me.ClaimBody = strText
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     明細書を除き、請求項に登録されている請求項No(【权利要求NN】)をインクリメントする </summary>
        ''' --------------------------------------------------------------------------------
        Public Sub IncrementClaimNo(Optional ByVal intStartClaimNo As Integer = -1)
            Dim strText As String = Me.ClaimBody
            Dim matchs As MatchCollection = Regex.Matches("" & strText, "【权利要求(\d+)】")
            Dim li As List(Of KeyValuePair(Of Integer, String)) =
                        (From m As System.Text.RegularExpressions.Match In matchs Order By m.Index _
                         Select New KeyValuePair(Of Integer, String)(m.Groups(1).Index, m.Groups(1).ToString)).ToList
            ' Only markers numbered at or above intStartClaimNo are raised by one; the default of
            ' -1 raises all of them. With start 3, markers 1, 3, 4 become 1, 4, 5. Digits too
            ' large for Integer fail TryParse, leave num at 0 and are replaced by "1".
            For i As Integer = li.Count - 1 To 0 Step -1
                Dim num As Integer
                Dim pair As KeyValuePair(Of Integer, String) = li(i)
                Dim strNum As String = pair.Value
                If Not Integer.TryParse(strNum, num) OrElse
                        num >= intStartClaimNo Then
                    strText = Left(strText, pair.Key) & (num + 1).ToString &
                          Mid(strText, pair.Key + pair.Value.Length + 1)
                End If
            Next i

            Me.ClaimBody = strText
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        ''' 段落番号付加処理 </summary>
        ''' --------------------------------------------------------------------------------
        Public Sub InsertParagraphNo()
            ' Paragraph numbers are applied only to the specification, by passing its whole body
            ' through ResetParagraphNo.
            Me.SpecificationBody = ResetParagraphNo(Me.SpecificationBody)
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     出願書類添付本文データクラス取得 </summary>
        ''' <param name="blnChkData">True：チェックを行う、False：行わない</param>
        ''' <returns>出願書類添付本文データクラス</returns>
        ''' --------------------------------------------------------------------------------
        Public Function GetApplicationData(
                    Optional ByVal blnChkData As Boolean = False
                ) As ApplicationData
            ' Whether figures are needed depends on the specification having any figure
            ' explanations or any loaded figure image, so each call also parses the specification.
            Dim fe As SpecificationData = GetSpecificationData()
            Dim blnIsNeedFigure As Boolean = (fe.FigureExplanationList.Count > 0 OrElse m_lstImgFigure.Count > 0)
            Return New ApplicationData(
                            GetDocText(DOC_ID_APPLICATION, False),
                            blnIsNeedFigure,
                            blnChkData
                        )
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     明細書データクラス取得 </summary>
        ''' <param name="blnRemoveParagraphNo">
        '''     True：段落番号を削除してから処理する
        '''     False：段落番号が設定されていないものとして処理する
        ''' </param>
        ''' <returns>明細書データクラス</returns>
        ''' --------------------------------------------------------------------------------
        Public Function GetSpecificationData(
                    Optional ByVal blnRemoveParagraphNo As Boolean = True,
                    Optional ByVal blnChkData As Boolean = False,
                    Optional ByVal lstNGWords As List(Of String) = Nothing
                ) As SpecificationData
            ' The specification is rebuilt from its current text on every call; the optional NG
            ' word list and the check flag are passed on unchanged.
            Return New SpecificationData(
                            GetDocText(DOC_ID_SPECIFICATION, False),
                            blnRemoveParagraphNo,
                            blnChkData,
                            lstNGWords
                        )
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     特許請求の範囲データクラス取得 </summary>
        ''' <returns>特許請求の範囲データクラス</returns>
        ''' --------------------------------------------------------------------------------
        Public Function GetClaimData(
                    Optional ByVal blnChkData As Boolean = False,
                    Optional ByVal lstNGWords As List(Of String) = Nothing
                ) As ClaimData
            ' Each call builds a new ClaimData from the current claim text; nothing is cached.
            Return New ClaimData(
                            GetDocText(DOC_ID_CLAIM, False),
                            blnChkData,
                            lstNGWords
                        )
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     要約データクラス取得 </summary>
        ''' <returns>要約データクラス</returns>
        ''' --------------------------------------------------------------------------------
        Public Function GetSummaryData(
                    Optional ByVal blnChkData As Boolean = False,
                    Optional ByVal lstNGWords As List(Of String) = Nothing
                ) As SummaryData
            ' Each call builds a new SummaryData from the current summary text; nothing is cached.
            Return New SummaryData(
                            GetDocText(DOC_ID_SUMMARY, False),
                            blnChkData,
                            lstNGWords
                        )
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     特実キーワード置換処理 </summary>
        ''' <param name="blnIsTokkyo">True：特許文書　False：実案文書</param>
        ''' --------------------------------------------------------------------------------
        Public Sub ReplaceTokuJitsuKeyWord(ByVal blnIsTokkyo As Boolean)
            ' All four bodies are rewritten for the given type and the type flag is stored; unlike
            ' LoadData, this marks the document as modified.
            Me.ApplicationBody = ReplaceTokuJitsuKeyWordSub(Me.ApplicationBody, blnIsTokkyo)
            Me.SpecificationBody = ReplaceTokuJitsuKeyWordSub(Me.SpecificationBody, blnIsTokkyo)
            Me.ClaimBody = ReplaceTokuJitsuKeyWordSub(Me.ClaimBody, blnIsTokkyo)
            Me.SummaryBody = ReplaceTokuJitsuKeyWordSub(Me.SummaryBody, blnIsTokkyo)
            m_blnIsTokkyo = blnIsTokkyo
            '変更フラグ
            Me.IsModified = True
        End Sub

#End Region      '公開メソッド

    End Class      ' DocData

#End Region      'クラス

End Class     ' clsPatStory_DocCommon_CW

' Loads a patent document into this DocData from either a PSF zip archive or another text-based
' format, then offers helpers built on the loaded state. For PSF files, LoadData reads an XML
' DataSet from one zip entry and checks its version. Files older than 5.0 go through
' ConvertDataFromVer4_9. Newer files get their section bodies copied into m_dicDocInfo and their
' images loaded, and both then rebuild figure sign areas and table text areas. Other formats go
' through clsDocText_CW. Either way, LoadData then derives m_blnIsTokkyo and remembers which file
' supplied each section. The remaining members copy the document, look up or replace images,
' renumber claims with a regex and wrap each section's text in a data object.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Ionic.Zip

Partial Public Class clsPatStory_DocCommon_CW

    Partial Public Class DocData
        Implements IDisposable

        ''' <summary>
        ''' 作成されたデータを読み込む
        ''' </summary>
        ''' <param name="strFile">ファイル名</param>
        ''' <param name="blnShowConvMsg">ダイアログのメッセージを表示するかどうか</param>
        ''' <param name="blnReqImage">画像の取込を行うか</param>
        ''' <param name="blnCheckDoc">データ形式のチェックを行うか</param>
        ''' <param name="blnIsGrayScale">読み込んだ画像をグレースケール化するかどうか</param>
        ''' <param name="blnKeepAttrTag">属性タグをはがさずに残すかどうか</param>
        Public Sub LoadData(Optional ByVal strFile As String = "", Optional ByVal blnShowConvMsg As Boolean = True, Optional ByVal blnReqImage As Boolean = True, Optional ByVal blnCheckDoc As Boolean = True, Optional ByVal blnIsGrayScale As Boolean = False, Optional ByVal blnKeepAttrTag As Boolean = False, Optional ByVal blnCheckFigImgID As Boolean = False)
            ' 保存が必要か
            Dim blnNeedSave As Boolean = False
            ' Holds every table from the PSF XML entry; the figure-sign and text-area tables stay
            ' Nothing unless the file contains them.
            Dim ds As New DataSet
            Dim dtFigSign As DataTable = Nothing
            Dim dtTableEtcTextArea As DataTable = Nothing
            Try
                ' 初期化処理
                SetInit()
                ' 変換エラーが起きたか
                m_blnConvErr = False

                ' The checker is created only when blnCheckDoc is True and is handed to
                ' clsDocText_CW for non-PSF files; otherwise Nothing is passed.
                m_dtc = Nothing
                If blnCheckDoc = True Then
                    m_dtc = New DataCheck(True)
                End If

                ' These resets happen before the empty-name exit, so calling LoadData with no file
                ' name leaves an initialised, empty document without setting m_blnCancelled.
                m_dtMemo_Work = Nothing
                m_strOriginalPatentName = ""

                m_blnReadOnly = False

                ' ファイル名がない場合
                If strFile = "" Then Exit Sub
                ' ファイルが存在しない場合
                If File.Exists(strFile) = False Then
                    ' Caught by the outer handler below, which sets m_blnCancelled and shows the
                    ' message only when blnShowConvMsg is True.
                    Throw New clsPatStory_Exception_CW.FileNotFoundException(clsUtil_CW.GetStringFormat("未发现文件。" & vbCrLf & "（{0}）", strFile))
                End If

                ' Repaints the owner form before the possibly slow load, but only if that form is
                ' still open.
                If blnShowConvMsg Then
                    ' フォームが存在し、クローズ処理が行われていない場合
                    If clsUtil_CW.IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()
                End If

                'クレーム、明細書等全てのデータが含まれるファイル形式の場合
                Dim strExtension As String = LCase(Path.GetExtension(strFile))
                ' Both sides are lower-cased, so ".PSF" and ".Psf" also take the archive path;
                ' every other extension falls to the clsDocText_CW branch.
                If strExtension = LCase(".psf") Then
                    Dim strTarget As String

                    '読み込み専用でないかを確認する
                    Dim fas As FileAttributes = File.GetAttributes(strFile)
                    ' Masks the read-only bit; the result decides both the temp-file copy and
                    ' whether the temp file is deleted in the inner Finally.
                    m_blnReadOnly = (fas And FileAttributes.ReadOnly) = FileAttributes.ReadOnly

                    ' Clearing the read-only attribute on the temp copy lets the Finally block
                    ' delete it afterwards, since a read-only file cannot be deleted with
                    ' File.Delete.
                    If m_blnReadOnly Then
                        '読み込み専用の場合は、一次ファイルを作成して、その中にコピーする
                        strTarget = Path.GetTempFileName
                        File.Copy(strFile, strTarget, True)
                        'Fileの読み取り専用属性を解除する
                        fas = fas And (Not FileAttributes.ReadOnly)
                        'FileAttributesを設定する
                        File.SetAttributes(strTarget, fas)
                    Else
                        '読み込み専用でない場合は、元のファイルから読み込む
                        strTarget = strFile
                    End If

                    ' Declared outside the inner Try because the 4.8 image-filter check after the
                    ' Try still needs the version.
                    Dim verDoc As System.Version
                    Try
                        ' The Using closes the archive before the inner Finally deletes any temp
                        ' copy.
                        Using psf As ZipFile = ZipFile.Read(strTarget)
                            ' 書誌、GeneralInfo等を取り出し
                            Dim ze As ZipEntry = psf.Item(PAT_STORY_DATA_URI)
                            ' Xmlを取り出し
                            Using ms As New MemoryStream
                                ' The entry is extracted into memory so ReadXml can read it as a
                                ' stream.
                                ze.Extract(ms)
                                ' Extract leaves the position at the end of the stream; without
                                ' rewinding, ReadXml would see no data.
                                ms.Seek(0, SeekOrigin.Begin)
                                ' ReadSchema applies the schema embedded in the XML, so columns
                                ' come back typed rather than as plain strings.
                                ds.ReadXml(ms, XmlReadMode.ReadSchema)
                            End Using
                            ' If the VERSION table or its first row is missing, the exception
                            ' lands in the generic Catch and is reported as a format error.
                            Dim dtVersion As DataTable = ds.Tables("VERSION")
                            ' Only the first row carries the version; e.g. MAJOR=4, MINOR=9 gives
                            ' Version 4.9, which is below 5.0 and triggers conversion.
                            Dim drVersion As DataRow = dtVersion.Rows(0)
                            verDoc = New Version(CInt(drVersion("MAJOR")), CInt(drVersion("MINOR")))

                            ' Indexing ds.Tables by a missing name yields Nothing, so these work
                            ' tables are Nothing for archives without them.
                            m_dtFigure_Work = ds.Tables("FIGURE")
                            m_dtTableEtc_Work = ds.Tables("TABLE_ETC")

                            'Memo情報
                            If ds.Tables.Contains("MEMO") Then
                                ' m_dtMemo_Work stays Nothing unless a MEMO table exists, which
                                ' skips the memo copy further down.
                                m_dtMemo_Work = ds.Tables("MEMO")
                            End If

                            ' 図面クレーム対応文書
                            If ds.Tables.Contains(TABLE_FIGURE_SIGN_AREAS) Then
                                dtFigSign = ds.Tables(TABLE_FIGURE_SIGN_AREAS)
                            End If
                            ' 表など文書
                            If ds.Tables.Contains(TABLE_TABLE_ETC_TEXT_AREAS) Then
                                dtTableEtcTextArea = ds.Tables(TABLE_TABLE_ETC_TEXT_AREAS)
                            End If

                            ' VER 5.0より低い場合
                            If verDoc < New System.Version(5, 0) Then
                                ' VER 5.0以降 への変換を行う
                                ' 変換の成否を返す、中止されたり、エラーが発生した場合 False
                                If Not ConvertDataFromVer4_9(psf, ds, verDoc, blnShowConvMsg) Then
                                    ' This exception is itself caught by the generic Catch below
                                    ' and rethrown with the same format-error message.
                                    Throw New clsPatStory_Exception_CW.FileNotAvailableException(clsUtil_CW.GetStringFormat("文件格式不正确。" & vbCrLf & "（{0}）", strFile))
                                End If
                            Else
                                ' メモリ上のDataSetから PatStoryDoc に読み込み
                                Dim dt As DataTable = ds.Tables(TABLE_DOC_BODY)
                                ' Rows whose ID is not already a key of m_dicDocInfo are ignored,
                                ' so unknown section IDs never add entries.
                                For Each dr As DataRow In dt.Rows
                                    ' Concatenating with "" turns DBNull into an empty string
                                    ' instead of throwing.
                                    Dim strID As String = "" & dr("ID")
                                    Dim strText As String = "" & dr("TEXT")
                                    If m_dicDocInfo.ContainsKey(strID) Then
                                        Dim di As DocInfo = m_dicDocInfo.Item(strID)
                                        di.Body = strText
                                    End If
                                Next

                                ' Only the 5.0+ path loads images here; older archives get theirs
                                ' through the conversion call.
                                LoadImageData(psf, verDoc)
                            End If

                            ' 図面クレーム対応文書
                            If dtFigSign IsNot Nothing Then
                                ' The helper's DocData is this instance, so the key the Find
                                ' callbacks use is written into m_strDocID here and overwritten on
                                ' each row.
                                Dim db As New DocData_BackCalcLink
                                db.DocData = Me
                                Dim i As Integer
                                For i = 0 To dtFigSign.Rows.Count - 1
                                    Dim drSign As DataRow = dtFigSign.Rows(i)
                                    With drSign
                                        db.DocData.m_strDocID = "" & .Item("IDX")
                                    End With

                                    ' 図面を取得する
                                    Dim img As DocDataImage = m_lstImgFigure.Find(AddressOf db.FindImg)
                                    ' Rows whose image is not found are skipped without error.
                                    If img IsNot Nothing Then
                                        With drSign
                                            ' 図面クレームキーを設定する
                                            db.DocData.m_strFigKey = "" & .Item(KEY_SIGN)
                                            ' キーに該当する部品情報を取得する
                                            Dim fs As clsPatStory_Common_CW_BL.FigureSignAreas = img.Image.FigureSignAreaList.Find(AddressOf db.FindFigKey)
                                            ' Groups rows by sign key: the first row for a key
                                            ' creates an entry with an empty rectangle array, and
                                            ' later rows with the same key only append rectangles.
                                            If fs Is Nothing Then
                                                fs = New clsPatStory_Common_CW_BL.FigureSignAreas(db.DocData.m_strFigKey, New Rectangle() {})
                                                img.Image.FigureSignAreaList.Add(fs)
                                            End If
                                            ' Each row gives one rectangle from its X, Y, width
                                            ' and height columns; a non-numeric value makes CInt
                                            ' throw and the load fails as a format error.
                                            fs.SignAreaList.Add(New System.Drawing.Rectangle(CInt(.Item("X")), CInt(.Item("Y")), CInt(.Item(KEY_WIDTH)), CInt(.Item(KEY_HEIGHT))))
                                        End With
                                    End If
                                    drSign = Nothing
                                Next
                            End If

                            ' 表など文書
                            If dtTableEtcTextArea IsNot Nothing Then
                                ' Same pattern as the figure block, but three key fields (document
                                ' ID, type from the "ID" column, index) are set on this instance
                                ' before each Find.
                                Dim db As New DocData_BackCalcLink
                                db.DocData = Me
                                Dim i As Integer
                                For i = 0 To dtTableEtcTextArea.Rows.Count - 1
                                    Dim drTxtArea As DataRow = dtTableEtcTextArea.Rows(i)
                                    With drTxtArea
                                        ' Assigned without the "" & conversion used for IDX, so a
                                        ' DBNull here is not turned into an empty string.
                                        db.DocData.m_strTableEtcDocID = .Item("DOC_ID")
                                        db.DocData.m_intTableEtcDocType = .Item("ID")
                                        db.DocData.m_strDocID = "" & .Item("IDX")
                                    End With

                                    ' 表など文書を取得する
                                    Dim img As DocDataImage = m_lstImgTableEtc.Find(AddressOf db.FindImgTableEtc)
                                    If img IsNot Nothing Then
                                        ' Type 0 always adds a new area per row with its extra
                                        ' attributes; type 1 merges rows sharing a TEXT key into
                                        ' one area; any other value is skipped.
                                        Select Case db.DocData.m_intTableEtcDocType
                                            Case 0
                                                With drTxtArea
                                                    db.DocData.m_strTableEtcTextAreaKey = "" & .Item("TEXT")
                                                End With
                                                Dim fs As New clsPatStory_Common_CW_BL.FigureSignAreas(db.DocData.m_strTableEtcTextAreaKey, New Rectangle() {})
                                                img.Image.FigureSignAreaList.Add(fs)
                                                With drTxtArea
                                                    fs.Exponent = "" & .Item(KEY_EXPONENT)
                                                    fs.Unit = "" & .Item(KEY_UNIT)
                                                    ' Each optional column is read only if the table has
                                                    ' it, so archives without these columns still load
                                                    ' and leave the defaults in place.
                                                    If dtTableEtcTextArea.Columns.Contains(KEY_KEYWORD) Then
                                                        fs.KeyWord = "" & .Item(KEY_KEYWORD)
                                                    End If
                                                    If dtTableEtcTextArea.Columns.Contains(KEY_EXCEPTWORD) Then
                                                        fs.ExceptWord = "" & .Item(KEY_EXCEPTWORD)
                                                    End If
                                                    If dtTableEtcTextArea.Columns.Contains(KEY_SAME_PARA_ON_COL) Then
                                                        fs.SameParaOnCol = clsUtil_CW.ConvStrToBln(CStr(.Item(KEY_SAME_PARA_ON_COL)))
                                                    End If
                                                    If dtTableEtcTextArea.Columns.Contains(KEY_SAME_PARA_ON_ROW) Then
                                                        fs.SameParaOnRow = clsUtil_CW.ConvStrToBln(CStr(.Item(KEY_SAME_PARA_ON_ROW)))
                                                    End If
                                                    If dtTableEtcTextArea.Columns.Contains(KEY_TARGET_IDX) Then
                                                        ' TargetIndex uses CInt directly, so an empty value
                                                        ' in an existing column throws and fails the whole
                                                        ' load.
                                                        fs.TargetIndex = CInt(.Item(KEY_TARGET_IDX))
                                                    End If
                                                    fs.SignAreaList.Add(New System.Drawing.Rectangle(CInt(.Item("X")), CInt(.Item("Y")), CInt(.Item(KEY_WIDTH)), CInt(.Item(KEY_HEIGHT))))
                                                End With
                                            Case 1
                                                With drTxtArea
                                                    db.DocData.m_strTableEtcTextAreaKey = "" & .Item("TEXT")
                                                End With
                                                Dim fs As clsPatStory_Common_CW_BL.FigureSignAreas = img.Image.FigureSignAreaList.Find(AddressOf db.FindTableEtcKey)
                                                If fs Is Nothing Then
                                                    fs = New clsPatStory_Common_CW_BL.FigureSignAreas(db.DocData.m_strTableEtcTextAreaKey, New Rectangle() {})
                                                    img.Image.FigureSignAreaList.Add(fs)
                                                End If
                                                fs.SignAreaList.Add(New System.Drawing.Rectangle(CInt(drTxtArea.Item("X")), CInt(drTxtArea.Item("Y")), CInt(drTxtArea.Item(KEY_WIDTH)), CInt(drTxtArea.Item(KEY_HEIGHT))))
                                        End Select
                                    End If
                                    drTxtArea = Nothing
                                Next
                            End If
                        End Using
                    Catch e As System.UnauthorizedAccessException
                        ' Access-denied errors get their own message; this also covers the
                        ' temp-file copy of a read-only source.
                        Throw New clsPatStory_Exception_CW.FileNotAvailableException(clsUtil_CW.GetStringFormat("对文件的访问被拒绝。" & vbCrLf & "（{0}）", strFile))
                    Catch e As Exception
                        ' Every other failure inside the archive block is reported with the same
                        ' generic format message, including missing entries or tables, bad casts
                        ' and failed conversion.
                        Throw New clsPatStory_Exception_CW.FileNotAvailableException(clsUtil_CW.GetStringFormat("文件格式不正确。" & vbCrLf & "（{0}）", strFile))
                    Finally
                        ' 一時ファイルを削除する
                        If m_blnReadOnly AndAlso File.Exists(strTarget) Then File.Delete(strTarget)
                    End Try

                    ' PSFファイル名を保持
                    m_strPSFileName = strFile

                    'VER 4.8より前の場合
                    If verDoc < New Version(4, 8) Then
                        '(VER4.X段階で消えるはずのCLAIMの図面画像が含まれて保存されてしまった
                        'ものをクリアーする)
                        m_lstImgFigure = m_lstImgFigure.Where(AddressOf clsPatStory_DocCommon_CW.DataCheck.FilterImgFig).ToList

                        'CLAIMの表内の画像も含まれていれば、クリアする
                        m_lstImgTableEtc = m_lstImgTableEtc.Where(AddressOf clsPatStory_DocCommon_CW.DataCheck.FilterImgClaimTbl).ToList
                    End If

                    ' 読み込み中に保存すべきデータが発見された場合
                    If blnNeedSave AndAlso m_blnReadOnly = False Then
                        ' 保存する
                        SaveData(strFile)
                    End If

                    ' Memo情報
                    If m_dtMemo_Work IsNot Nothing Then
                        ' Copies memo text into m_htDocMemo keyed by ID; assigning through Item
                        ' adds new keys and overwrites existing ones, so a repeated ID keeps the
                        ' last row's text.
                        For i As Integer = 0 To m_dtMemo_Work.Rows.Count - 1
                            Dim dr As DataRow = m_dtMemo_Work.Rows(i)
                            Dim strID As String = "" & dr.Item("ID")
                            Dim strText As String = "" & dr.Item("TEXT")
                            Dim Key As String = strID
                            m_htDocMemo.Item(Key) = strText     'Tempに一旦設定
                        Next
                    End If

                    ' 属性タグを取り除く
                    If blnKeepAttrTag = False Then
                        ' 取り除かれたテキストに再設定する
                        ApplicationBody = RemoveAttrTag(ApplicationBody)
                        ' Each body is read, stripped and written back through its property,
                        ' unless the caller asked to keep attribute tags.
                        SpecificationBody = RemoveAttrTag(SpecificationBody)
                        ClaimBody = RemoveAttrTag(ClaimBody)
                        SummaryBody = RemoveAttrTag(SummaryBody)
                    End If
                Else
                    ' Non-PSF files are parsed by clsDocText_CW, which is disposed at the end of
                    ' the Using block whether or not import succeeds.
                    Using clsText As New clsDocText_CW(blnCheckFigImgID)

                        ' データを読み込む
                        clsText.GetDocData(m_frmOwner, strFile, blnReqImage, True, m_dtc, blnShowConvMsg, True, True)

                        ' テキストデータを取り込む
                        SetDocBody("APPLICATION", AutoSeparateParagraph(RemoveImgTag(clsText.ApplicationText(True)), False, False), True)
                        ' Image tags are removed before paragraph separation; only the
                        ' specification passes True as the second AutoSeparateParagraph argument.
                        SetDocBody("SPECIFICATION", AutoSeparateParagraph(RemoveImgTag(clsText.SpecificationText(True)), True, False), True)
                        SetDocBody("CLAIM", AutoSeparateParagraph(RemoveImgTag(clsText.ClaimText(True)), False, False), True)
                        SetDocBody("SUMMARY", AutoSeparateParagraph(RemoveImgTag(clsText.SummaryText(True)), False, False), True)

                        ' Only the non-PSF path fills m_strOriginalPatentName; the PSF path leaves
                        ' it as the empty string set earlier.
                        m_strDocNo = clsText.DocumentNo
                        m_strOriginalPatentName = clsText.PatentName

                        '図面クレーム対応文書
                        'ダブっているとエラーの場合にここにエラーリストがセットされている
                        m_fdc = clsText.FigureDocCheckResult

                        '図面クレーム対応文書でエラーがない場合のみ、図面を取り込む
                        If m_fdc Is Nothing Then
                            '画像を取り込む(図面）
                            For Each itm As DocDataImage In clsText.FigureImgList
                                ' SetFigureImage replaces the image of an existing entry rather
                                ' than adding a duplicate entry for the same number.
                                SetFigureImage(itm.ImageNo, itm.Image)
                            Next
                        End If

                        ' 画像を取り込む(表、その他)
                        For Each itm As DocDataImage In clsText.TableEtcImgList
                            ' Table and other images are imported even when the figure check
                            ' reported errors.
                            SetTableEtcImage(itm.DocID, itm.ID, itm.ImageNo, itm.Image)
                        Next
                    End Using
                End If

                ' Folds the type reported by all four sections through MargeTokuJitsuType,
                ' starting from None.
                Dim tjt As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None
                ' GetApplicationData builds its own SpecificationData internally, so the
                ' specification text is processed twice here.
                Dim appdata As ApplicationData = GetApplicationData(False)
                tjt = MargeTokuJitsuType(tjt, appdata.TokuJitsuType)
                Dim sd As SpecificationData = GetSpecificationData(True, False, Nothing)
                tjt = MargeTokuJitsuType(tjt, sd.TokuJitsuType)
                Dim cd As ClaimData = GetClaimData(False, Nothing)
                tjt = MargeTokuJitsuType(tjt, cd.TokuJitsuType)
                Dim sm As SummaryData = GetSummaryData(False, Nothing)
                tjt = MargeTokuJitsuType(tjt, sm.TokuJitsuType)
                Select Case tjt
                    ' A document whose merged type is None (nothing detected) is treated the same
                    ' as TokkyoOnly.
                    Case TOKU_JITSU_TYPE.None, TOKU_JITSU_TYPE.TokkyoOnly
                        m_blnIsTokkyo = True
                    Case Else
                        m_blnIsTokkyo = False
                End Select

                ' 書かれた場所も残す
                If ApplicationBody <> "" Then m_strFile_Application = strFile
                If SpecificationBody <> "" Then m_strFile_Specification = strFile
                If ClaimBody <> "" Then m_strFile_Claim = strFile
                If SummaryBody <> "" Then m_strFile_Summary = strFile

                ' 図が含まれる場合
                If (m_lstImgFigure.Count > 0) OrElse (m_fdc IsNot Nothing) Then
                    ' The figure source is recorded when figure images were loaded or when the
                    ' figure check returned an error list, even though images were skipped in that
                    ' case.
                    m_strFile_Figure = strFile
                End If
            Catch ex As clsPatStory_Exception_CW.FileNotFoundException
                'キャンセルフラグを立てる
                m_blnCancelled = True
                ' Only the two custom exception types are handled; any other exception propagates
                ' to the caller, though the Finally below still resets IsModified.
                If blnShowConvMsg Then clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon_CW.DocData.LoadData", ex)
            Catch ex As clsPatStory_Exception_CW.FileNotAvailableException
                'キャンセルフラグを立てる
                m_blnCancelled = True
                ' Same handling as for a missing file: set the cancel flag and optionally show the
                ' error.
                If blnShowConvMsg Then clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon.DocData_CW.LoadData", ex)
            Finally
                '今回保存した際に処理したデータはIsModified=Trueとなっているので、
                '初期状態に戻す
                IsModified = False
            End Try
        End Sub

        ''' <summary>
        ''' コピーを作成する
        ''' </summary>
        ''' <returns>コピーされたオブジェクト</returns>
        Public Function Copy() As DocData
            ' Only the four bodies and the two image lists are carried over; memos, file names,
            ' flags and read-only state stay as the constructor leaves them.
            Dim dx As New DocData(m_frmOwner, "", True, True, True, False, False, False)
            dx.ApplicationBody = Me.ApplicationBody
            dx.SpecificationBody = Me.SpecificationBody
            dx.ClaimBody = Me.ClaimBody
            dx.SummaryBody = Me.SummaryBody

            ' Each image entry is added through DocDataImage.Copy(False) rather than being shared
            ' by reference with the source list.
            For i As Integer = 0 To m_lstImgFigure.Count - 1
                Dim di As DocDataImage = m_lstImgFigure(i)
                dx.FigureDataList.Add(di.Copy(False))
            Next i

            For i As Integer = 0 To m_lstImgTableEtc.Count - 1
                Dim di As DocDataImage = m_lstImgTableEtc(i)
                dx.TableEtcDataList.Add(di.Copy(False))
            Next i

            Return dx
        End Function

        ''' <summary>
        ''' 読み込んだデータを設定する
        ''' </summary>
        ''' <param name="strDocID">文書タイプID</param>
        ''' <param name="strBody">本文</param>
        ''' <param name="strDispBody">表示用本文</param>
        Public Sub SetLoadedDocBody(ByVal strDocID As String, ByVal strBody As String, ByVal strDispBody As String)
            'ロード時に設定するのは、Body_BeforeEditと再現性で使うので、UndoBufferをクリアーの必要なし
            Dim di As DocInfo
            ' Unknown document IDs are ignored silently.
            If m_dicDocInfo.ContainsKey(strDocID) Then
                di = m_dicDocInfo(strDocID)
                ' Body_BeforeEdit is captured only on the first call per DocInfo; later calls
                ' update just the undo buffer.
                If di.SetDefaultFormData = False Then
                    di.Body_BeforeEdit = strBody
                    di.SetDefaultFormData = True
                End If
                di.SetUndoBuffer(strDispBody, "", True)
            End If
        End Sub

        ''' <summary>
        ''' 図面を設定する
        ''' </summary>
        ''' <param name="strNo">図面番号('1','2(a)'等)</param>
        ''' <param name="img">図面のイメージ情報</param>
        Public Sub SetFigureImage(ByVal strNo As String, ByVal img As ImageInfo)
            ' When Find returns an entry its image is replaced in place; otherwise a new entry
            ' with this number is appended.
            Dim dxi As DocDataImage = m_lstImgFigure.Find(AddressOf (New DocData_BackCalcLink With {.FigImageNo = strNo, .DocData = Me}).FindFigImg)
            If dxi Is Nothing Then
                m_lstImgFigure.Add(New DocDataImage(strNo, img))
            Else
                dxi.Image = img
            End If
        End Sub

        ''' <summary>
        ''' 表、その他画像を設定する
        ''' </summary>
        ''' <param name="strDoc">文書ID</param>
        ''' <param name="intID">文書下位ID</param>
        ''' <param name="strNo">表の場合： '全[C][1] 00121'等　その他の場合：'全[D]00001'等</param>
        ''' <param name="img">イメージの情報</param>
        Public Sub SetTableEtcImage(ByVal strDoc As String, ByVal intID As Integer, ByVal strNo As String, ByVal img As ImageInfo)
            ' Table entries are matched on document ID, sub ID and image number together; unlike
            ' SetFigureImage, no DocData is set on the helper.
            Dim dxi As DocDataImage = m_lstImgTableEtc.Find(AddressOf (New DocData_BackCalcLink With {.TableEtcDocID = strDoc, .TableEtcID = intID, .TableEtcImageNo = strNo}).FindTableEtcImg)
            If dxi Is Nothing Then
                m_lstImgTableEtc.Add(New DocDataImage(strDoc, intID, strNo, img))
            Else
                dxi.Image = img
            End If
        End Sub

        ''' <summary>
        ''' 図面情報を返す
        ''' </summary>
        ''' <param name="strNo">図番</param>
        ''' <returns>該当する図面データ</returns>
        Public Function GetFigureImage(ByVal strNo As String) As DocDataImage
            ' List.Find returns Nothing when no entry matches, so callers must handle a missing
            ' figure.
            Dim dxiRet As DocDataImage = m_lstImgFigure.Find(AddressOf (New DocData_BackCalcLink With {.FigImageNo = strNo}).FindFigImg)
            Return dxiRet
        End Function

        ''' <summary>
        ''' 表、その他画像を返す
        ''' </summary>
        ''' <param name="strDoc">文書番号</param>
        ''' <param name="intID">文書下位ID</param>
        ''' <param name="strNo">char[1,2:表][8:その他] String</param>
        ''' <returns>該当する図面データ</returns>
        Public Function GetTableEtcImage(ByVal strDoc As String, ByVal intID As Integer, ByVal strNo As String) As DocDataImage
            Dim dxiRet As DocDataImage = m_lstImgTableEtc.Find(AddressOf (New DocData_BackCalcLink With {.TableEtcDocID = strDoc, .TableEtcID = intID, .TableEtcImageNo = strNo}).FindTableEtcImg)
            Return dxiRet
        End Function

        ''' <summary>
        ''' クレームの番号を1から順番に振りなおす
        ''' </summary>
        ''' <remarks>【権利要求1】のような文字列が含まれているかどうかを検索し、それを振りなおす</remarks>
        Public Sub ResetClaimNo()
            'マッチした物をListに集める
            Dim strBuf As String = ClaimBody
            ' "" & guards against a Nothing body; numbers with no brackets or another label are
            ' not matched.
            Dim mcs As MatchCollection = Regex.Matches("" & strBuf, "【权利要求(\d+)】")
            ' Each key is the index of the digit group, not of the whole match, so only the digits
            ' get replaced.
            Dim lstAll As List(Of KeyValuePair(Of Integer, String)) = (From ms As Match In mcs Order By ms.Index Select New KeyValuePair(Of Integer, String)(ms.Groups(1).Index, ms.Groups(1).Value)).ToList

            '後ろから置換していくことによって、前のIndexが狂わないようにする
            For i As Integer = lstAll.Count - 1 To 0 Step -1
                With lstAll(i)
                    ' Left keeps the first .Key characters and Mid resumes one-based after the
                    ' digits; e.g. "【权利要求3】a【权利要求7】b" becomes "【权利要求1】a【权利要求2】b", with the later
                    ' one replaced first.
                    strBuf = Left(strBuf, .Key) & (i + 1).ToString & Mid(strBuf, .Key + .Value.Length + 1)
                End With
            Next

            ' Writing back through the property applies whatever the ClaimBody setter does, even
            ' when nothing was renumbered.
            ClaimBody = strBuf
        End Sub

        ''' <summary>
        ''' クレーム番号を再採番する
        ''' </summary>
        ''' <param name="intStartClaimNo">スタートのクレーム番号(デフォルト：-1)</param>
        ''' <remarks>【権利要求1】のような文字列が含まれているかどうかを検索し、それを再採番する</remarks>
        Public Sub IncrementClaimNo(Optional ByVal intStartClaimNo As Integer = -1)
            'マッチした物をListに集める
            Dim strBuf As String = ClaimBody
            ' Uses the same pattern as ResetClaimNo, but shifts numbers by one instead of
            ' renumbering from 1.
            Dim mcs As MatchCollection = Regex.Matches("" & strBuf, "【权利要求(\d+)】")

            '一旦List形式にする
            Dim lstAll As List(Of KeyValuePair(Of Integer, String)) = (From ms As Match In mcs Order By ms.Index Select New KeyValuePair(Of Integer, String)(ms.Groups(1).Index, ms.Groups(1).Value)).ToList

            '後ろから置換していくことによって、前のIndexが狂わないようにする
            For i As Integer = lstAll.Count - 1 To 0 Step -1
                With lstAll.Item(i)
                    '再採番する基本数以上の場合置換
                    Dim n As Integer
                    Dim strClaimNo As String = .Value
                    ' With the default of -1, every number is raised by one; with intStartClaimNo
                    ' = 3, claims 2, 3, 4 become 2, 4, 5.
                    If Integer.TryParse(strClaimNo, n) = False OrElse n >= intStartClaimNo Then
                        ' Working backwards matters because a number can grow a digit (9 to 10),
                        ' which would shift the indexes of later matches.
                        strBuf = Left(strBuf, .Key) & (n + 1).ToString & Mid(strBuf, .Key + .Value.Length + 1)
                    End If
                End With
            Next

            ClaimBody = strBuf
        End Sub

        ''' <summary>
        ''' 明細書の段落番号を振りなおす
        ''' </summary>
        Public Sub InsertParagraphNo()
            ' The renumbered text replaces the whole specification body through its property.
            SpecificationBody = ResetParagraphNo(SpecificationBody)
        End Sub

        ''' <summary>
        ''' PSF形式へ保存する際に出力するデータを返す
        ''' </summary>
        ''' <returns>データ</returns>
        ''' <remarks>文書データの整理等を行った後のデータ</remarks>
        Public Function GetApplicationData(Optional ByVal blnChkData As Boolean = False) As ApplicationData
            ' The specification is built with paragraph numbers removed and no checking, only to
            ' read its figure-explanation list.
            Dim sd As SpecificationData = GetSpecificationData(True, False, Nothing)

            ' Figures count as attached when the specification explains any figure or when any
            ' figure image is loaded.
            Dim blnIsAttachFig As Boolean = (sd.FigureExplanationList.Count > 0 OrElse m_lstImgFigure.Count > 0)
            Return New ApplicationData(GetDocText("APPLICATION", False), blnIsAttachFig, blnChkData)
        End Function

        ''' <summary>
        ''' PSF形式へ保存する際に出力するデータを返す
        ''' </summary>
        ''' <returns>データ</returns>
        ''' <remarks>文書データの整理等を行った後のデータ</remarks>
        Public Function GetSpecificationData(Optional ByVal blnRemoveParagraphNo As Boolean = True, Optional ByVal blnChkData As Boolean = False, Optional ByVal lstNGWords As List(Of String) = Nothing) As SpecificationData
            ' Reads the current specification text and hands paragraph-number removal, checking
            ' and NG words to SpecificationData.
            Return New SpecificationData(GetDocText("SPECIFICATION", False), blnRemoveParagraphNo, blnChkData, lstNGWords)
        End Function

        ''' <summary>
        ''' PSF形式へ保存する際に出力するデータを返す
        ''' </summary>
        ''' <returns>データ</returns>
        ''' <remarks>文書データの整理等を行った後のデータ</remarks>
        Public Function GetClaimData(Optional ByVal blnChkData As Boolean = False, Optional ByVal lstNGWords As List(Of String) = Nothing) As ClaimData
            ' Reads the current claim text and hands checking and NG words to ClaimData.
            Return New ClaimData(GetDocText("CLAIM", False), blnChkData, lstNGWords)
        End Function

        ''' <summary>
        ''' PSF形式へ保存する際に出力するデータを返す
        ''' </summary>
        ''' <returns>データ</returns>
        ''' <remarks>文書データの整理等を行った後のデータ</remarks>
        Public Function GetSummaryData(Optional ByVal blnChkData As Boolean = False, Optional ByVal lstNGWords As List(Of String) = Nothing) As SummaryData
            ' Reads the current summary text and hands checking and NG words to SummaryData.
            Return New SummaryData(GetDocText("SUMMARY", False), blnChkData, lstNGWords)
        End Function

        ''' <summary>
        ''' 現在の内容から特許／実用の内容を置換し、IsModified = Trueとする
        ''' </summary>
        ''' <param name="blnIsTokkyo">特許かどうか</param>
        Public Sub ReplaceTokuJitsuKeyWord(ByVal blnIsTokkyo As Boolean)
            ' All four sections are rewritten through their properties, so empty sections are
            ' still processed.
            ApplicationBody = ReplaceTokuJitsuKeyWordSub(ApplicationBody, blnIsTokkyo)
            SpecificationBody = ReplaceTokuJitsuKeyWordSub(SpecificationBody, blnIsTokkyo)
            ClaimBody = ReplaceTokuJitsuKeyWordSub(ClaimBody, blnIsTokkyo)
            SummaryBody = ReplaceTokuJitsuKeyWordSub(SummaryBody, blnIsTokkyo)
            ' The stored flag is updated to match the requested type, and LoadData recomputes it
            ' on the next load.
            m_blnIsTokkyo = blnIsTokkyo

            ' Set after all replacements, unlike LoadData, which clears IsModified in its Finally
            ' block.
            IsModified = True
        End Sub

    End Class


End Class

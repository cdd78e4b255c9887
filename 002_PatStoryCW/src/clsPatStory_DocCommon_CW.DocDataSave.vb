' Saves the document to a single zip archive: the text bodies, figure and table-etc image records,
' their sign or text areas, memos and a version table are built as DataTables and merged into one
' DataSet. That DataSet is written as XML with its schema and stored as one zip entry. Each image
' that has a temp file is added to the zip under a relative URI, and that URI is recorded in the
' image's row so the row and the entry can be matched. Area rectangles become one row each,
' carrying the same IDX as their image row. The Cancelled and FigureDocCheckResult properties only
' expose fields that other code sets.
Imports System.IO
Partial Public Class clsPatStory_DocCommon_CW
    Partial Public Class DocData
        Implements IDisposable

        ''' <summary>
        ''' Read-only view of m_blnCancelled; nothing in this file changes it.
        ''' </summary>
        Public ReadOnly Property Cancelled As Boolean
            Get
                Return m_blnCancelled
            End Get
        End Property

        ''' <summary>
        ''' Plain pass-through to m_fdc with no checks on the assigned value.
        ''' </summary>
        Public Property FigureDocCheckResult As FigureDocCheckForN
            Get
                Return m_fdc
            End Get
            Set(value As FigureDocCheckForN)
                m_fdc = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the whole archive in memory and on disk in one pass. Any exception leaves
        ''' m_strPSFileName and IsModified untouched, because both are set only after the Using
        ''' blocks end.
        ''' </summary>
        Public Sub SaveData(ByVal strFile As String)
            Dim dt As DataTable

            Dim ds As New DataSet
            ' DataSetName becomes the root element name of the written XML.
            ds.DataSetName = DATASET_NAME

            ' ms must stay open until zf.Save, because DotNetZip reads a stream passed to AddEntry
            ' only when the archive is saved.
            Using ms As New MemoryStream
                Using zf As New Ionic.Zip.ZipFile
                    ' Entry names are encoded as UTF-8 when they cannot be stored in the default
                    ' encoding.
                    zf.AlternateEncoding = System.Text.Encoding.GetEncoding("UTF-8")
                    zf.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
                    ' Zip64 extensions are used only when entry sizes or counts require them.
                    zf.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary

                    '本文
                    dt = New DataTable
                    ' Holds one ID/TEXT row for each of the four body sections, filled by
                    ' SetDocBodyTable.
                    dt.TableName = TABLE_DOC_BODY
                    dt.Columns.Add("ID", GetType(String))
                    dt.Columns.Add("TEXT", GetType(String))
                    dt.AcceptChanges()
                    SetDocBodyTable(dt, "APPLICATION", Me.ApplicationBody)
                    SetDocBodyTable(dt, "SPECIFICATION", Me.SpecificationBody)
                    SetDocBodyTable(dt, "CLAIM", Me.ClaimBody)
                    SetDocBodyTable(dt, "SUMMARY", Me.SummaryBody)
                    ' Stores one row per sign rectangle across all figures; IDX links each row
                    ' back to its figure row in dtImg.
                    Dim dtFSA As New DataTable()
                    With dtFSA
                        .TableName = TABLE_FIGURE_SIGN_AREAS
                        'テーブル定義
                        .Columns.Add("IDX", GetType(String))
                        .Columns.Add(KEY_SIGN, GetType(String))
                        .Columns.Add("X", GetType(Integer))
                        .Columns.Add("Y", GetType(Integer))
                        .Columns.Add(KEY_WIDTH, GetType(Integer))
                        .Columns.Add(KEY_HEIGHT, GetType(Integer))
                        .AcceptChanges()
                    End With

                    'データの登録
                    Dim dtImg As DataTable = GetEmptyFigureTable()
                    ' The loop index i, not the figure number, names the zip entry; for example,
                    ' the third figure (i = 2) gets "/FIGURE_2".
                    For i As Integer = 0 To Me.m_lstImgFigure.Count - 1
                        Dim imgFormatType As ImageInfo.IMAGE_FORMAT_TYPE = ImageInfo.IMAGE_FORMAT_TYPE.Auto
                        ' These defaults are written when the figure has no ImageInfo.
                        Dim imgCutOff As Double = 70

                        Dim imgFig As DocDataImage = Me.m_lstImgFigure(i)
                        Dim strFigureNo As String = imgFig.ImageNo
                        Dim img As ImageInfo = imgFig.Image

                        Dim intDisplayAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
                        Dim intDocumentAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
                        Dim blnAllowCheckSign As Boolean
                        Dim tf As clsUtil_CW.TempFile
                        Dim lstFSA As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
                        ' A figure without an image still gets a row, with angle 0, checking
                        ' allowed and no file, so its number is kept in the saved data.
                        If img Is Nothing Then
                            intDisplayAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            intDocumentAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            blnAllowCheckSign = True
                            tf = Nothing
                            lstFSA = Nothing
                        Else
                            intDisplayAngle = img.DisplayAngle
                            intDocumentAngle = img.DocumentAngle
                            blnAllowCheckSign = img.AllowCheckSign
                            tf = img.TempFile
                            lstFSA = img.FigureSignAreaList
                            imgFormatType = img.FormatType
                            imgCutOff = img.CutOff
                        End If

                        Dim dr As DataRow = dtImg.NewRow
                        dr("IDX") = strFigureNo
                        dr(KEY_DISPLAY_ANGLE) = intDisplayAngle
                        dr(KEY_DOC_ANGLE) = intDocumentAngle
                        dr(KEY_ALLOW_CHECK_SIGN) = clsUtil_CW.ConvBlnToStr(blnAllowCheckSign)
                        dr(KEY_IMAGE_FORMAT) = imgFormatType
                        dr(KEY_LUMINANCE_CUT_OFF) = imgCutOff

                        Dim strRltvUri As String
                        If tf Is Nothing Then
                            ' An empty IMAGE_FILE marks a figure that has no zip entry.
                            strRltvUri = ""
                        Else
                            strRltvUri = "/FIGURE_" & i.ToString
                            ' DotNetZip reads the temp file from disk at save time, so it must
                            ' still exist when zf.Save runs. Renaming FileName sets the path used
                            ' inside the archive.
                            Dim zei As Ionic.Zip.ZipEntry = zf.AddFile(tf.FileName)
                            zei.FileName = clsPatStory_Common_CW_BL.ConvUriToZipPath(strRltvUri)
                        End If
                        ' The same relative URI is stored in the row, so the row can be matched to
                        ' its entry.
                        dr("IMAGE_FILE") = strRltvUri
                        dtImg.Rows.Add(dr)
                        'Figure_SIGNエリア 保存
                        If Not lstFSA Is Nothing Then
                            For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In lstFSA
                                ' Each rectangle becomes its own row; a sign with three rectangles
                                ' gives three rows with the same IDX and sign.
                                For Each rect As Rectangle In fsa.SignAreaList
                                    dr = dtFSA.NewRow
                                    dr("IDX") = strFigureNo
                                    dr(KEY_SIGN) = fsa.Sign
                                    dr("X") = rect.X
                                    dr("Y") = rect.Y
                                    dr(KEY_WIDTH) = rect.Width
                                    dr(KEY_HEIGHT) = rect.Height
                                    dtFSA.Rows.Add(dr)
                                Next
                            Next
                        End If
                        ' Marks the rows as unchanged before the table is merged.
                        dtFSA.AcceptChanges()
                    Next
                    dtImg.AcceptChanges()

                    'TABLE_ETCエリア保存用データテーブル
                    Dim dtTableEtc As New DataTable()
                    With dtTableEtc
                        .TableName = TABLE_TABLE_ETC_TEXT_AREAS
                        'テーブル定義
                        .Columns.Add("DOC_ID", GetType(String))
                        .Columns.Add("ID", GetType(Integer))
                        .Columns.Add("IDX", GetType(String))
                        .Columns.Add("TEXT", GetType(String))
                        .Columns.Add(KEY_EXPONENT, GetType(String))
                        .Columns.Add(KEY_UNIT, GetType(String))
                        .Columns.Add(KEY_KEYWORD, GetType(String))
                        .Columns.Add(KEY_EXCEPTWORD, GetType(String))
                        .Columns.Add(KEY_SAME_PARA_ON_COL, GetType(String))
                        .Columns.Add(KEY_SAME_PARA_ON_ROW, GetType(String))
                        .Columns.Add(KEY_TARGET_IDX, GetType(Integer))
                        .Columns.Add("X", GetType(Integer))
                        .Columns.Add("Y", GetType(Integer))
                        .Columns.Add(KEY_WIDTH, GetType(Integer))
                        .Columns.Add(KEY_HEIGHT, GetType(Integer))
                        .AcceptChanges()
                    End With
                    'TABLE_ETCエリアのデータ登録
                    Dim dtTableEtcImg As DataTable = GetEmptyTableEtcTable()
                    ' Mirrors the figure loop, but rows are identified by DOC_ID, ID and IDX
                    ' together, and areas carry extra text attributes.
                    For i As Integer = 0 To Me.m_lstImgTableEtc.Count - 1
                        Dim imgFormatType As ImageInfo.IMAGE_FORMAT_TYPE = ImageInfo.IMAGE_FORMAT_TYPE.Auto
                        Dim imgCutOff As Integer = 70

                        Dim imgTe As DocDataImage = Me.m_lstImgTableEtc(i)
                        Dim intID As Integer = imgTe.ID
                        Dim strNnm As String = imgTe.ImageNo
                        Dim strDocID As String = imgTe.DocID
                        Dim img As ImageInfo = imgTe.Image

                        Dim intDisplayAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
                        Dim intDocumentAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
                        Dim blnAllowCheckSign As Boolean
                        Dim tf As clsUtil_CW.TempFile
                        Dim lstFSA As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
                        If img Is Nothing Then
                            intDisplayAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            intDocumentAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            blnAllowCheckSign = True
                            tf = Nothing
                            lstFSA = Nothing
                        Else
                            intDisplayAngle = img.DisplayAngle
                            intDocumentAngle = img.DocumentAngle
                            blnAllowCheckSign = img.AllowCheckSign
                            tf = img.TempFile
                            lstFSA = img.FigureSignAreaList
                            imgFormatType = img.FormatType
                            imgCutOff = img.CutOff
                        End If

                        Dim dr As DataRow = dtTableEtcImg.NewRow
                        dr("DOC_ID") = strDocID
                        dr("ID") = intID
                        dr("IDX") = strNnm
                        dr(KEY_DISPLAY_ANGLE) = intDisplayAngle
                        dr(KEY_DOC_ANGLE) = intDocumentAngle
                        ' The check flag goes into the KEY_ALLOW_CHECK_TEXT column here, while
                        ' figures use KEY_ALLOW_CHECK_SIGN.
                        dr(KEY_ALLOW_CHECK_TEXT) = clsUtil_CW.ConvBlnToStr(blnAllowCheckSign)
                        dr(KEY_IMAGE_FORMAT) = imgFormatType
                        dr(KEY_LUMINANCE_CUT_OFF) = imgCutOff
                        Dim strRltvUri As String
                        If tf Is Nothing Then
                            strRltvUri = ""
                        Else
                            ' The entry name combines DocID, ID and the loop index; for example,
                            ' DocID "D1", ID 5 and i = 0 give "/TABLE_ETC_D1_5_0". Including i
                            ' keeps names distinct even when DocID and ID repeat.
                            strRltvUri = "/TABLE_ETC_" & strDocID & "_" & intID.ToString & "_" & i.ToString
                            Dim zei As Ionic.Zip.ZipEntry = zf.AddFile(tf.FileName)
                            zei.FileName = clsPatStory_Common_CW_BL.ConvUriToZipPath(strRltvUri)
                        End If
                        dr("IMAGE_FILE") = strRltvUri
                        dtTableEtcImg.Rows.Add(dr)
                        If Not lstFSA Is Nothing Then
                            For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In lstFSA
                                For Each rect As Rectangle In fsa.SignAreaList
                                    ' In this table the area's sign text goes into the TEXT
                                    ' column, and booleans are stored as strings through
                                    ' ConvBlnToStr.
                                    dr = dtTableEtc.NewRow
                                    dr("DOC_ID") = strDocID
                                    dr("ID") = intID
                                    dr("IDX") = strNnm
                                    dr("TEXT") = fsa.Sign
                                    dr(KEY_EXPONENT) = fsa.Exponent
                                    dr(KEY_UNIT) = fsa.Unit
                                    dr(KEY_KEYWORD) = fsa.KeyWord
                                    dr(KEY_EXCEPTWORD) = fsa.ExceptWord
                                    dr(KEY_SAME_PARA_ON_COL) = clsUtil_CW.ConvBlnToStr(fsa.SameParaOnCol)
                                    dr(KEY_SAME_PARA_ON_ROW) = clsUtil_CW.ConvBlnToStr(fsa.SameParaOnRow)
                                    dr(KEY_TARGET_IDX) = fsa.TargetIndex
                                    dr("X") = rect.X
                                    dr("Y") = rect.Y
                                    dr(KEY_WIDTH) = rect.Width
                                    dr(KEY_HEIGHT) = rect.Height
                                    dtTableEtc.Rows.Add(dr)
                                Next
                            Next
                        End If
                        dtTableEtc.AcceptChanges()
                    Next
                    dtTableEtcImg.AcceptChanges()
                    ' Holds one row per memo that has text.
                    Dim dtMemo As New DataTable()
                    With dtMemo
                        .TableName = "MEMO"
                        'テーブル定義
                        .Columns.Add("ID", GetType(String))
                        .Columns.Add("TEXT", GetType(String))
                        .AcceptChanges()
                    End With
                    For Each strID As String In Me.m_htDocMemo.Keys
                        ' Concatenating with "" turns a Nothing value into an empty string, so
                        ' memos with no text are skipped and are not saved.
                        Dim v As String = "" & Me.m_htDocMemo(strID)
                        If v <> "" Then
                            Dim dr As DataRow = dtMemo.NewRow
                            dr("ID") = strID
                            dr("TEXT") = "" & Me.m_htDocMemo(strID)
                            dtMemo.Rows.Add(dr)
                        End If
                    Next
                    ' Records m_verCurrentPSData so the data can be identified when the file is
                    ' read back.
                    Dim dtVer As DataTable = clsPatStory_Common_CW_BL.GetdtVersion(m_verCurrentPSData)
                    ' Merge copies each table's schema and rows into ds; the order of these calls
                    ' sets the table order in the XML.
                    ds.Merge(dtVer)
                    ds.Merge(dt)
                    ds.Merge(dtImg)
                    ds.Merge(dtFSA)
                    ds.Merge(dtTableEtcImg)
                    ds.Merge(dtTableEtc)
                    ds.Merge(dtMemo)

                    ' WriteSchema embeds the schema, so a reader gets the Integer column types
                    ' back instead of plain strings.
                    ds.WriteXml(ms, XmlWriteMode.WriteSchema)
                    ' Rewinding is required; without it the zip would read from the end of ms and
                    ' store an empty entry.
                    ms.Seek(0, SeekOrigin.Begin)
                    ' The XML is stored under PAT_STORY_DATA_URI, next to the image entries.
                    Dim zeiPat As Ionic.Zip.ZipEntry = zf.AddEntry(PAT_STORY_DATA_URI, ms)
                    zf.Save(strFile)

                End Using
            End Using

            ' Reached only after zf.Save succeeds, so the stored file name and the cleared
            ' modified flag reflect a completed save.
            Me.m_strPSFileName = strFile
            Me.IsModified = False
        End Sub

    End Class
End Class

' Saves the whole document into one zip archive. Body texts, image metadata for figures and for
' table-type images, their sign or text areas, non-empty memos and a version table are each built
' as a DataTable. These tables are merged into one DataSet, which is written as XML with its
' schema into a memory stream and added as a single entry. Each image's temporary file becomes its
' own entry, and its in-archive path is recorded in that image row's IMAGE_FILE column, which ties
' the XML rows to the image entries. Only after the archive is saved are the current file name and
' the modified flag updated.
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Partial Public Class clsPatStory_DocCommon_CW

#Region "書類データクラス"
    Partial Public Class DocData
        Implements IDisposable

#Region "テーブル定数定義"
#End Region



        ''' <summary>
        ''' Builds every table before calling zipData.Save, so no file is written until all rows
        ''' exist. The image temporary files must still exist when Save runs, because their contents
        ''' are read into the archive at that point.
        ''' </summary>
        Public Sub SaveData(strFile As String)
            'データセット作成
            Dim dsDoc As New DataSet
            ' The data set name becomes the root element name of the XML that WriteXml produces.
            dsDoc.DataSetName = DATASET_NAME

            Dim dtDocBody As DataTable
            Dim dtFigureSign As DataTable
            Dim dtTableEtcTextAra As DataTable
            Dim dtMemo As DataTable
            Dim dt As DataTable
            Dim row As DataRow

            ' The memory stream is the outer Using because the zip entry added from it is read
            ' only when zipData.Save runs. Disposing the stream before the zip would leave that
            ' entry unreadable.
            Using msDocInfo As New System.IO.MemoryStream
                Using zipData As New Ionic.Zip.ZipFile
                    ' Entry names are built from DocID values, so UTF-8 is allowed for names that
                    ' the default zip name encoding cannot hold.
                    zipData.AlternateEncoding = System.Text.Encoding.GetEncoding("UTF-8")
                    zipData.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
                    ' Zip64 extensions are written only when the archive's size or entry count
                    ' exceeds classic zip limits.
                    zipData.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary

                    '## 文書本文部テーブルを作成
                    dtDocBody = New DataTable
                    ' Holds one row per document section, keyed by a fixed ID string.
                    dtDocBody.TableName = TABLE_DOC_BODY
                    dtDocBody.Columns.Add("ID", GetType(String))
                    dtDocBody.Columns.Add("TEXT", GetType(String))
                    dtDocBody.AcceptChanges()

                    ' Each call pairs a fixed ID string with one body property, in the order
                    ' application, specification, claim, summary.
                    SetDocBodyTable(dtDocBody, "APPLICATION", ApplicationBody)
                    SetDocBodyTable(dtDocBody, "SPECIFICATION", SpecificationBody)
                    SetDocBodyTable(dtDocBody, "CLAIM", ClaimBody)
                    SetDocBodyTable(dtDocBody, "SUMMARY", SummaryBody)

                    '図表関連の構造式部
                    dtFigureSign = New DataTable
                    ' Holds one row per rectangle, not per sign. A sign with three rectangles on
                    ' figure "1" gives three rows, all with IDX "1" and the same sign.
                    dtFigureSign.TableName = TABLE_FIGURE_SIGN_AREAS
                    dtFigureSign.Columns.Add("IDX", GetType(String))
                    dtFigureSign.Columns.Add(KEY_SIGN, GetType(String))
                    dtFigureSign.Columns.Add("X", GetType(Integer))
                    dtFigureSign.Columns.Add("Y", GetType(Integer))
                    dtFigureSign.Columns.Add(KEY_WIDTH, GetType(Integer))
                    dtFigureSign.Columns.Add(KEY_HEIGHT, GetType(Integer))
                    dtFigureSign.AcceptChanges()

                    '図表イメージ部
                    dt = GetEmptyFigureTable()
                    For i As Integer = 0 To m_lstImgFigure.Count - 1

                        '出力時に使うデフォルト値をセット
                        'サムネイル生成時に上書きされる
                        Dim _FormatType = ImageInfo.IMAGE_FORMAT_TYPE.Auto
                        ' These defaults are kept only when the figure has no ImageInfo. Otherwise
                        ' they are replaced from the image below.
                        Dim _CutOff As Double = 70.0

                        Dim _img As DocDataImage = m_lstImgFigure(i)
                        Dim strNo As String = _img.ImageNo
                        Dim _II As ImageInfo = _img.Image

                        Dim displayAngle, documentAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
                        Dim allowCheckSign As Boolean
                        Dim tmpF As clsUtil_CW.TempFile
                        Dim lst As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)

                        ' A figure without image data still gets a row, with Angle0, sign checking
                        ' allowed and the default format and cut-off. It gets an empty IMAGE_FILE
                        ' and no sign-area rows, so its image number is still saved.
                        If _II Is Nothing Then
                            '空の場合
                            displayAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            documentAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            allowCheckSign = True
                            tmpF = Nothing
                            lst = Nothing

                        Else
                            displayAngle = _II.DisplayAngle
                            documentAngle = _II.DocumentAngle
                            allowCheckSign = _II.AllowCheckSign
                            tmpF = _II.TempFile
                            lst = _II.FigureSignAreaList

                            _FormatType = _II.FormatType
                            _CutOff = _II.CutOff
                        End If

                        row = dt.NewRow
                        row("IDX") = strNo
                        row(KEY_DISPLAY_ANGLE) = displayAngle
                        row(KEY_DOC_ANGLE) = documentAngle
                        ' Booleans are stored as strings through ConvBlnToStr, matching the
                        ' String-typed flag columns elsewhere in this method.
                        row(KEY_ALLOW_CHECK_SIGN) = clsUtil_CW.ConvBlnToStr(allowCheckSign)
                        row(KEY_IMAGE_FORMAT) = _FormatType
                        row(KEY_LUMINANCE_CUT_OFF) = _CutOff

                        'Zipに画像部追加
                        Dim filePath As String
                        If tmpF Is Nothing Then
                            filePath = ""

                        Else
                            ' The entry path uses the loop index rather than ImageNo, so entry
                            ' names stay unique even if two figures share a number. For example,
                            ' the third figure becomes "/FIGURE_2". The row keeps this URI form,
                            ' while the entry itself is named with the converted zip path.
                            filePath = "/FIGURE_" & i.ToString
                            ' AddFile would name the entry after the temporary file's own path, so
                            ' the name is overwritten right away with the converted path.
                            Dim ent As Ionic.Zip.ZipEntry = zipData.AddFile(tmpF.FileName)
                            ent.FileName = clsPatStory_Common_CW_BL.ConvUriToZipPath(filePath)
                        End If
                        ' An empty string marks a figure that has no image entry in the archive.
                        row("IMAGE_FILE") = filePath

                        dt.Rows.Add(row)

                        '図表内式エリア
                        If lst Is Nothing = False Then
                            For Each signAreas As clsPatStory_Common_CW_BL.FigureSignAreas In lst
                                For Each area As Rectangle In signAreas.SignAreaList
                                    row = dtFigureSign.NewRow
                                    row("IDX") = strNo
                                    row(KEY_SIGN) = signAreas.Sign
                                    row("X") = area.X
                                    row("Y") = area.Y
                                    row(KEY_WIDTH) = area.Width
                                    row(KEY_HEIGHT) = area.Height
                                    dtFigureSign.Rows.Add(row)
                                Next
                            Next
                        End If
                        ' AcceptChanges runs after each figure, leaving all rows added so far in
                        ' the Unchanged state.
                        dtFigureSign.AcceptChanges()
                    Next
                    dt.AcceptChanges()


                    ' Text areas of table-type images are tied to their image row by the
                    ' combination of DOC_ID, ID and IDX. IDX alone can repeat across documents.
                    dtTableEtcTextAra = New DataTable
                    dtTableEtcTextAra.TableName = TABLE_TABLE_ETC_TEXT_AREAS
                    dtTableEtcTextAra.Columns.Add("DOC_ID", GetType(String))
                    dtTableEtcTextAra.Columns.Add("ID", GetType(Integer))
                    dtTableEtcTextAra.Columns.Add("IDX", GetType(String))
                    dtTableEtcTextAra.Columns.Add("TEXT", GetType(String))
                    dtTableEtcTextAra.Columns.Add(KEY_EXPONENT, GetType(String))
                    dtTableEtcTextAra.Columns.Add(KEY_UNIT, GetType(String))
                    dtTableEtcTextAra.Columns.Add(KEY_KEYWORD, GetType(String))
                    dtTableEtcTextAra.Columns.Add(KEY_EXCEPTWORD, GetType(String))
                    dtTableEtcTextAra.Columns.Add(KEY_SAME_PARA_ON_COL, GetType(String))
                    dtTableEtcTextAra.Columns.Add(KEY_SAME_PARA_ON_ROW, GetType(String))
                    'リライト範囲選択用
                    dtTableEtcTextAra.Columns.Add(KEY_TARGET_IDX, GetType(Integer))
                    dtTableEtcTextAra.Columns.Add("X", GetType(Integer))
                    dtTableEtcTextAra.Columns.Add("Y", GetType(Integer))
                    dtTableEtcTextAra.Columns.Add(KEY_WIDTH, GetType(Integer))
                    dtTableEtcTextAra.Columns.Add(KEY_HEIGHT, GetType(Integer))
                    dtTableEtcTextAra.AcceptChanges()

                    ' Same defaulting and row layout as the figure loop. This row adds DOC_ID and
                    ' ID, and writes the check flag under KEY_ALLOW_CHECK_TEXT.
                    Dim dtTableEtc As DataTable = GetEmptyTableEtcTable()
                    For i As Integer = 0 To m_lstImgTableEtc.Count - 1

                        '出力時に使うデフォルト値をセット
                        'サムネイル生成時に上書きされる
                        Dim _FormatType = ImageInfo.IMAGE_FORMAT_TYPE.Auto
                        ' Here the default cut-off is an Integer, unlike the Double used for
                        ' figures. The value read from the image below is assigned into this
                        ' Integer.
                        Dim _CutOff As Integer = 70

                        Dim _info As DocDataImage = m_lstImgTableEtc(i)
                        Dim intID As Integer = _info.ID
                        Dim strNo As String = _info.ImageNo
                        Dim strDocID As String = _info.DocID
                        Dim _II As ImageInfo = _info.Image

                        Dim displayAngle, documentAngle As clsPatStory_Common_CW_BL.IMAGE_ANGLE
                        Dim allowCheckSign As Boolean
                        Dim tmpF As clsUtil_CW.TempFile
                        Dim lst As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)

                        ' With no ImageInfo, the row is still written with default values, an
                        ' empty IMAGE_FILE and no text-area rows.
                        If _II Is Nothing Then
                            '空の場合
                            displayAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            documentAngle = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
                            allowCheckSign = True
                            tmpF = Nothing
                            lst = Nothing

                        Else
                            displayAngle = _II.DisplayAngle
                            documentAngle = _II.DocumentAngle
                            allowCheckSign = _II.AllowCheckSign
                            tmpF = _II.TempFile
                            lst = _II.FigureSignAreaList

                            _FormatType = _II.FormatType
                            _CutOff = _II.CutOff
                        End If

                        row = dtTableEtc.NewRow
                        row("DOC_ID") = strDocID
                        row("ID") = intID
                        row("IDX") = strNo
                        row(KEY_DISPLAY_ANGLE) = displayAngle
                        row(KEY_DOC_ANGLE) = documentAngle
                        ' The value comes from AllowCheckSign, but it is stored in the text-check
                        ' column of this table.
                        row(KEY_ALLOW_CHECK_TEXT) = clsUtil_CW.ConvBlnToStr(allowCheckSign)
                        row(KEY_IMAGE_FORMAT) = _FormatType
                        row(KEY_LUMINANCE_CUT_OFF) = _CutOff

                        'Zipに画像部追加
                        Dim filePath As String
                        If tmpF Is Nothing Then
                            filePath = ""

                        Else
                            ' For example, DocID "D1", ID 5 at list position 0 gives
                            ' "/TABLE_ETC_D1_5_0". The trailing index keeps names unique even when
                            ' a DocID and ID pair repeats.
                            filePath = "/TABLE_ETC_" & strDocID & "_" & intID.ToString & "_" & i.ToString
                            Dim ent As Ionic.Zip.ZipEntry = zipData.AddFile(tmpF.FileName)
                            ent.FileName = clsPatStory_Common_CW_BL.ConvUriToZipPath(filePath)
                        End If
                        row("IMAGE_FILE") = filePath

                        dtTableEtc.Rows.Add(row)

                        ' Each rectangle becomes its own row and copies every attribute of its
                        ' area group. A group with two rectangles therefore writes its text,
                        ' exponent, unit, keywords and flags twice.
                        If lst Is Nothing = False Then
                            For Each TextAreas As clsPatStory_Common_CW_BL.FigureSignAreas In lst
                                For Each area As Rectangle In TextAreas.SignAreaList
                                    row = dtTableEtcTextAra.NewRow
                                    row("DOC_ID") = strDocID
                                    row("ID") = intID
                                    row("IDX") = strNo
                                    row("TEXT") = TextAreas.Sign
                                    row(KEY_EXPONENT) = TextAreas.Exponent
                                    row(KEY_UNIT) = TextAreas.Unit
                                    row(KEY_KEYWORD) = TextAreas.KeyWord
                                    row(KEY_EXCEPTWORD) = TextAreas.ExceptWord
                                    row(KEY_SAME_PARA_ON_COL) = clsUtil_CW.ConvBlnToStr(TextAreas.SameParaOnCol)
                                    row(KEY_SAME_PARA_ON_ROW) = clsUtil_CW.ConvBlnToStr(TextAreas.SameParaOnRow)
                                    'リライト範囲
                                    row(KEY_TARGET_IDX) = TextAreas.TargetIndex
                                    '座標
                                    row("X") = area.X
                                    ' Coordinates and size come straight from the Rectangle, in
                                    ' the units the image's area list uses.
                                    row("Y") = area.Y
                                    row(KEY_WIDTH) = area.Width
                                    row(KEY_HEIGHT) = area.Height
                                    dtTableEtcTextAra.Rows.Add(row)
                                Next
                            Next
                        End If
                        ' Text-area rows are accepted after each table-type image, as in the
                        ' figure loop.
                        dtTableEtcTextAra.AcceptChanges()
                    Next
                    dtTableEtc.AcceptChanges()

                    'メモ部ID、テキストテーブルを作成
                    dtMemo = New DataTable
                    dtMemo.TableName = "MEMO"
                    dtMemo.Columns.Add("ID", GetType(String))
                    dtMemo.Columns.Add("TEXT", GetType(String))
                    dtMemo.AcceptChanges()

                    ' Prefixing "" turns a Nothing value into an empty string. Memos that are
                    ' missing or empty produce no row, so only keys with text are saved.
                    For Each strKey As String In m_htDocMemo.Keys
                        Dim strText As String = "" & m_htDocMemo(strKey)
                        If strText <> "" Then
                            row = dtMemo.NewRow
                            row("ID") = strKey
                            row("TEXT") = "" & m_htDocMemo(strKey)
                            dtMemo.Rows.Add(row)
                        End If
                    Next

                    ' The version table records m_verCurrentPSData alongside the document tables
                    ' in the same XML.
                    Dim dtVersion As DataTable = clsPatStory_Common_CW_BL.GetdtVersion(m_verCurrentPSData)

                    '全体を合体
                    dsDoc.Merge(dtVersion)
                    dsDoc.Merge(dtDocBody)
                    dsDoc.Merge(dt)
                    dsDoc.Merge(dtFigureSign)
                    dsDoc.Merge(dtTableEtc)
                    dsDoc.Merge(dtTableEtcTextAra)
                    dsDoc.Merge(dtMemo)
                    ' WriteSchema embeds the column types, such as Integer coordinates, in the
                    ' XML, so the types are not lost to plain text.
                    dsDoc.WriteXml(msDocInfo, XmlWriteMode.WriteSchema)

                    '書類部追加
                    msDocInfo.Seek(0, SeekOrigin.Begin)
                    ' The whole XML document is stored as one entry under PAT_STORY_DATA_URI, next
                    ' to the image entries.
                    Dim ent2 As Ionic.Zip.ZipEntry = zipData.AddEntry(PAT_STORY_DATA_URI, msDocInfo)

                    'Zipファイルに保存
                    zipData.Save(strFile)
                End Using
            End Using

            ' These lines are reached only if Save did not throw. A failed save leaves the
            ' previous file name and the modified flag unchanged.
            m_strPSFileName = strFile
            Me.IsModified = False
        End Sub

    End Class
#End Region
End Class

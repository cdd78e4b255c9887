' Converts patent document bodies between plain text and paragraph-tagged HTML, renumbers
' paragraphs, and keeps the per-document bodies of a DocData instance in a dictionary keyed by
' document ID. SetInit seeds that dictionary with four IDs, and the body getters and setters only
' act on keys already present; "FIGURE" is handled separately and built from the figure image
' list. CreateData either resets to that empty state or loads a file. The remaining private
' routines build empty image tables, read patent info from the first row of a work table, and
' migrate figure and table images held in older data layouts into the current image lists,
' recording any failure in m_blnConvErr.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Web
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL

Partial Public Class clsPatStory_DocCommon_CW

#Region "クラス「DocData」"
    Partial Class DocData
        Implements IDisposable

#Region "定数、列挙値"
#End Region

#Region "プロパティ変数 宣言"

#End Region

#Region "メソッド"


        ''' <summary>
        ''' Splits a body into paragraphs. Input with &lt;br&gt; tags uses them as the only line
        ''' breaks. CR marks a hard paragraph break, and LF marks a line that may be joined to the
        ''' next. Lines inside a CR segment are kept together as a soft break (later turned into
        ''' &lt;br&gt;) unless a rule forces a new paragraph. Each resulting unit is wrapped by
        ''' AddParagraphTag.
        ''' </summary>
        Public Shared Function AutoSeparateParagraph(ByVal strBody As String, _
                                                     ByVal blnIsSpecification As Boolean, _
                                                     Optional blnRemoveOrgParaNo As Boolean = False) As String

            ' Text that is blank once tags are stripped and entities decoded gives an empty
            ' result, not an empty paragraph.
            If clsUtil_CW.TrimMultiLine(HttpUtility.HtmlDecode((Regex.Replace("" & strBody, "<[^>]+>", "")))) = "" Then Return ""

            Dim strary() As String
            Dim strBodyNew As String
            Dim intCnt As Integer
            Dim strLine As String
            Dim strLineFinal As String
            Dim blnEndPara As Boolean
            Dim blnEndParaNo As Boolean

            Dim strBody1 As String = clsUtil_CW.ConvCrLfToLf(strBody)
            ' When <br> tags are present, raw LFs are only source formatting, so they are dropped
            ' and each <br> becomes the LF line marker.
            If Regex.IsMatch("" & strBody1, "<br(\s+[^>]*)?/?>", RegexOptions.IgnoreCase) Then
                strBody1 = Replace(strBody1, vbLf, "")
                strBody1 = Regex.Replace("" & strBody1, "<br(\s+[^>]*)?/?>", vbLf, RegexOptions.IgnoreCase)
            End If

            strBody1 = Regex.Replace("" & strBody1, "\r+", vbCr)
            strBody1 = clsUtil_CW.TrimMultiLine(strBody1)
            strary = Split(strBody1, vbCr)

            strBodyNew = ""
            blnEndPara = False
            blnEndParaNo = False
            For intCnt = 0 To strary.Length - 1
                ' Trailing whitespace, including trailing LFs, is removed and leading LFs are cut,
                ' so the split below yields no empty edge lines; inner LF runs collapse to one.
                Dim strLine0 As String = Regex.Replace("" & strary(intCnt), "\s+$", "")
                strLine = Regex.Replace("" & strLine0, "^\n+", "")
                Dim strAry2() As String = Split(Regex.Replace("" & strLine, "\n+", vbLf), vbLf)
                Dim intCntL As Integer

                strLineFinal = ""
                For intCntL = 0 To strAry2.Length - 1
                    Dim strLineOne As String = ("" & strAry2(intCntL))
                    strLineFinal &= strLineOne
                    If intCntL < strAry2.Length - 1 Then
                        Dim strLineOneNext As String = ("" & strAry2(intCntL + 1))
                        ' A line ending in 书 closes a heading such as a document title, so it
                        ' always starts a new paragraph.
                        If Regex.IsMatch("" & strLineOne, "书$") Then
                            strLineFinal &= vbCr
                        ElseIf Not Regex.IsMatch("" & strLineOne, "说\s*明\s*书\s*摘\s*要|摘要|摘\s*要\s*附\s*图|权\s*利\s*要\s*求\s*书|权利要求|说\s*明\s*书|说明|技术领域|背景技术|发明内容|实用新型内容|附图说明|具体实施方式|发明名称|附图标记说明|符号说明|说\s*明\s*书\s*附\s*图|说明书附图") _
                            AndAlso Not Regex.IsMatch("" & strLineOne, "\s+") _
                            AndAlso Not Regex.IsMatch("" & strLineOneNext, "^\d+\.") _
                            AndAlso Not (Regex.IsMatch("" & strLineOne, "。$") AndAlso Regex.IsMatch("" & strLineOneNext, "[^\s*]")) _
                            AndAlso Not Regex.IsMatch("" & strLineOneNext, "说\s*明\s*书\s*摘\s*要|摘要|摘\s*要\s*附\s*图|权\s*利\s*要\s*求\s*书|权利要求|说\s*明\s*书|说明|技术领域|背景技术|发明内容|实用新型内容|附图说明|具体实施方式|发明名称|附图标记说明|符号说明|说\s*明\s*书\s*附\s*图|说明书附图") Then
                                'ただの改行
                            strLineFinal &= vbLf
                        Else
                            ' Any other case becomes a hard break, which the split below turns
                            ' into a separate paragraph.
                            strLineFinal &= vbCr
                        End If
                    End If
                Next

                Dim strUnitAry() As String = Split(strLineFinal, vbCr)
                For Each strUnit As String In strUnitAry
                    strBodyNew &= AddParagraphTag(strUnit)
                Next

            Next

            ' LFs next to <p> or </p> tags are removed first, so only LFs inside a paragraph
            ' become <br>.
            strBodyNew = Regex.Replace("" & strBodyNew, "\n+(</?p(\s+[^>]*)?>)", "$1", RegexOptions.IgnoreCase)
            strBodyNew = Regex.Replace("" & strBodyNew, "(</?p(\s+[^>]*)?>)\n+", "$1", RegexOptions.IgnoreCase)
            strBodyNew = Replace(strBodyNew, vbLf, "<br>")
            Return strBodyNew

        End Function

        ''' <summary>
        ''' Rebuilds 【0001】-style paragraph numbers from scratch. Old number paragraphs and markers
        ''' are stripped. Then every &lt;p&gt; chunk after the first that has no other 【…】 item gets
        ''' a new zero-padded number paragraph in front of it. For example, 5 becomes 【0005】.
        ''' </summary>
        Public Shared Function ResetParagraphNo(ByVal strBody As String) As String
            Dim strBodyNew As String = strBody
            Dim intCntPara As Integer
            Dim intParaNo As Integer

            ' Paragraphs holding nothing but an old number are removed whole, so no empty <p> is
            ' left where they stood.
            strBodyNew = Regex.Replace("" & strBodyNew, "<p(\s+[^>]*)?>\s*【\d+】\s*</p(\s+[^>]*)?>", "", _
                                        RegexOptions.IgnoreCase)
            strBodyNew = Regex.Replace("" & strBodyNew, "【\d+】", "", RegexOptions.IgnoreCase)
            strBodyNew = CStr(RemoveEmptyParagraph(strBodyNew, True))
            strBodyNew = Regex.Replace("" & strBodyNew, "<p(\s+[^>]*)?>", "<p>", RegexOptions.IgnoreCase)
            ' References such as 【图1】, 【表2】 or 【非专利文献3】 are hidden behind placeholder brackets.
            ' Without this they would match the 【[^】]+】 check below, and the paragraphs that cite
            ' them would lose their numbers.
            strBodyNew = Regex.Replace("" & strBodyNew, "【(?<NET_ITEM>([图表化数]|公式|非?专利文献)\d+[^】]*)】", "｛＠｛＃｛＠｛${NET_ITEM}｝＃｝＠｝＃｝")
            Dim strAryPara() As String = Split(strBodyNew, "<p>")
            Dim strBodyTemp As String = ""
            intParaNo = 1

            For intCntPara = 0 To strAryPara.Length - 1
                Dim strPara As String = strAryPara(intCntPara)
                ' Text before the first <p> is kept only when it is not blank, and it is never
                ' numbered.
                If intCntPara <> 0 OrElse clsUtil_CW.TrimMultiLine(strPara) <> "" Then
                    strPara = Regex.Replace("" & strPara, "</?p(\s+[^>]*)?>", _
                                                        "", RegexOptions.IgnoreCase)
                    ' Example: "<p>text A</p><p>【图1】 shows</p>" yields 【0001】 before "text A" and
                    ' 【0002】 before the figure paragraph, because the figure reference is still a
                    ' placeholder at this point.
                    If intCntPara > 0 _
                         AndAlso Not Regex.IsMatch("" & strPara, "【[^】]+】") Then
                        strBodyTemp &= "<p>【" & Format(intParaNo, "0000") & "】</p>"
                        intParaNo += 1
                    End If
                    strBodyTemp &= "<p>" & strPara & "</p>"
                End If
            Next

            ' Placeholders are turned back into the original brackets only after numbering is
            ' done.
            strBodyTemp = Replace(strBodyTemp, "｛＠｛＃｛＠｛", "【")
            strBodyTemp = Replace(strBodyTemp, "｝＃｝＠｝＃｝", "】")
            Return strBodyTemp
        End Function

        ''' <summary>
        ''' Only replaces an existing entry; unknown IDs are ignored, so the set of document IDs
        ''' never grows here.
        ''' </summary>
        Public Sub SetDocInfo(ByVal strDocID As String, ByVal dif As DocInfo)
            If m_dicDocInfo.ContainsKey(strDocID) Then
                m_dicDocInfo.Item(strDocID) = dif
            End If
        End Sub

        ''' <summary>
        ''' "FIGURE" is generated from the figure images rather than stored. Other unknown IDs give
        ''' "". A stored empty body is replaced by the default text only when the caller asks for
        ''' it.
        ''' </summary>
        Public Function GetDocBody(ByVal strDocID As String, Optional ByVal blnDefaultBodyIfEmpty As Boolean = False) As String
            Dim strBody As String
            Dim dif As DocInfo

            Select Case strDocID
                Case "FIGURE"
                    Return GetFigureBody()
            End Select

            If m_dicDocInfo.ContainsKey(strDocID) Then
                dif = m_dicDocInfo.Item(strDocID)
                strBody = dif.Body
            Else
                Return ""
            End If

            If strBody = "" Then
                If blnDefaultBodyIfEmpty Then
                    Return GetDefaultDocBody(strDocID)
                End If
            End If

            Return strBody

        End Function

        ''' <summary>
        ''' Returns the template body for each known ID. The exception list is only passed to the
        ''' specification template, and unknown IDs give "".
        ''' </summary>
        Public Function GetDefaultDocBody(ByVal strDocID As String, _
                                        Optional ByVal lstExceptionID As List(Of String) = Nothing) As String
            Select Case strDocID
                Case "APPLICATION"
                    Return GetDefaultApplicationBody()
                Case "SPECIFICATION"
                    Return GetDefaultSpecificationBody(lstExceptionID)
                Case "CLAIM"
                    Return GetDefaultClaimBody()
                Case "SUMMARY"
                    Return GetDefaultSummaryBody()
                Case "SUMMARYFIG"
                    Return "摘要附图" & vbCrLf
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Updates the body of a known ID and ignores unknown ones. The undo buffer is seeded only
        ''' while nothing can be undone yet, so the first stored body becomes the undo baseline and
        ''' later sets leave it alone.
        ''' </summary>
        Public Sub SetDocBody(ByVal strDocID As String, ByVal strBody As String, _
                                Optional blnSetUndoBuffer As Boolean = True)
            Dim dif As DocInfo
            If m_dicDocInfo.ContainsKey(strDocID) Then
                dif = m_dicDocInfo.Item(strDocID)
                dif.Body = strBody
                If blnSetUndoBuffer AndAlso Not dif.CanUndo Then
                    dif.SetUndoBuffer(strBody, "", False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the figure document: a heading paragraph, then one centered "图n" paragraph per
        ''' figure image in IdxKey order. For example, two figures give "&lt;p&gt;说明书附图&lt;/p&gt;"
        ''' followed by paragraphs for 图1 and 图2.
        ''' </summary>
        Public Function GetFigureBody() As String
            Dim strBody As String = ""
            strBody &= "<p>说明书附图</p>"

            Dim lstUnit As List(Of String) = _
                (From dif As DocDataImage In m_lstImgFigure _
                Order By dif.IdxKey _
                Select dif.IdxKey.GetNumText()).ToList()
            For Each strUnit As String In lstUnit
                strBody &= "<p style=""text-align: center; "">图" & strUnit & "</p>"
            Next
            Return strBody
        End Function

        ''' <summary>
        ''' Goes through GetDocBody, so "FIGURE", unknown IDs and the empty-body default behave the
        ''' same for text as for the body.
        ''' </summary>
        Public Function GetDocText(ByVal strDocID As String, Optional ByVal blnDefaultTextIfEmpty As Boolean = False) As String
            Return GetDocTextFromBody(GetDocBody(strDocID, blnDefaultTextIfEmpty))
        End Function

        ''' <summary>
        ''' Returns Nothing for IDs that are not registered, so callers must check before using the
        ''' result.
        ''' </summary>
        Public Function GetDocInfo(ByVal strDocID As String) As DocInfo
            If m_dicDocInfo.ContainsKey(strDocID) Then
                Return m_dicDocInfo.Item(strDocID)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Uses the ID's DocInfo directly; the ID must be one that SetInit registered.
        ''' </summary>
        Public Sub SetUndoBuffer(ByVal strDocID As String, ByVal strBody As String, Optional ByVal strBookMark As String = "")
            Dim dif As DocInfo = GetDocInfo(strDocID)
            dif.SetUndoBuffer(strBody, strBookMark, False)
        End Sub

        ''' <summary>
        ''' Standard dispose pattern: the Boolean overload releases resources, and finalization is
        ''' suppressed because that work is already done.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Resets the version marker and recreates the four registered document IDs, each with a
        ''' fresh DocInfo. Other IDs are then rejected by the get and set methods.
        ''' </summary>
        Private Sub SetInit()
            m_verCurrentPSData = New Version(5, 1)

            m_dicDocInfo.Clear()
            m_dicDocInfo.Add("APPLICATION", New DocInfo())
            m_dicDocInfo.Add("SPECIFICATION", New DocInfo())
            m_dicDocInfo.Add("CLAIM", New DocInfo())
            m_dicDocInfo.Add("SUMMARY", New DocInfo())
        End Sub

        ''' <summary>
        ''' An empty path produces a new blank document. Otherwise the file is loaded. Only
        ''' file-unavailable and file-not-found errors are caught, and they are shown only when
        ''' messages are enabled. Other exceptions reach the caller, and state is not reset after a
        ''' caught failure.
        ''' </summary>
        Private Sub CreateData(ByVal strFile As String, blnShowConvMsg As Boolean, _
                                blnReqImage As Boolean, blnCheckDoc As Boolean, blnIsGrayScale As Boolean, _
                                blnKeepAttrTag As Boolean, ByVal blnCheckFigImgID As Boolean)
            If strFile = "" Then
                SetInit()
                ClearData()
            Else
                Try
                    LoadData(strFile, blnShowConvMsg, blnReqImage, blnCheckDoc, _
                            blnIsGrayScale, blnKeepAttrTag, blnCheckFigImgID)
                Catch ex As clsPatStory_Exception_CW.FileNotAvailableException
                    If blnShowConvMsg Then clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon_CW.DocData.New(ByVal strXML As String)", ex)
                Catch ex As clsPatStory_Exception_CW.FileNotFoundException
                    If blnShowConvMsg Then clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon_CW.DocData.New(ByVal strXML As String)", ex)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Clears memos, both image lists and every remembered file name, but not the document
        ''' bodies.
        ''' </summary>
        Private Sub ClearData()
            m_htDocMemo.Clear()
            m_lstImgFigure.Clear()
            m_lstImgTableEtc.Clear()
            m_strPSFileName = ""
            m_strFile_Application = ""
            m_strFile_Specification = ""
            m_strFile_Claim = ""
            m_strFile_Summary = ""
            m_strFile_Figure = ""
        End Sub

        ''' <summary>
        ''' Appends one ID/TEXT row and accepts it, so the row is stored as unchanged rather than
        ''' added.
        ''' </summary>
        Private Sub SetDocBodyTable(ByVal dt As DataTable, ByVal strDocID As String, ByVal strBody As String)
            Dim dr As DataRow = dt.NewRow()
            dr("ID") = strDocID
            dr("TEXT") = strBody
            dt.Rows.Add(dr)
            dt.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Schema for figure rows: index, image file, the two angles, check-sign flag, image format
        ''' and luminance cut-off.
        ''' </summary>
        Private Function GetEmptyFigureTable() As DataTable
            Dim dt As New DataTable
            dt.TableName = "FIGURE"
            dt.Columns.Add("IDX", GetType(String))
            dt.Columns.Add("IMAGE_FILE", GetType(String))
            dt.Columns.Add(KEY_DISPLAY_ANGLE, GetType(Integer))
            dt.Columns.Add(KEY_DOC_ANGLE, GetType(Integer))
            dt.Columns.Add(KEY_ALLOW_CHECK_SIGN, GetType(String))
            dt.Columns.Add(KEY_IMAGE_FORMAT, GetType(Integer))
            dt.Columns.Add(KEY_LUMINANCE_CUT_OFF, GetType(Integer))
            dt.AcceptChanges()
            GetEmptyFigureTable = dt
        End Function

        ''' <summary>
        ''' Same idea for table-type images, plus an integer kind ID and the DOC_ID of the document
        ''' that holds the image.
        ''' </summary>
        Private Function GetEmptyTableEtcTable() As DataTable
            Dim dt As New DataTable
            dt.TableName = "TABLE_ETC"
            dt.Columns.Add("ID", GetType(Integer))
            dt.Columns.Add("IDX", GetType(String))
            dt.Columns.Add("IMAGE_FILE", GetType(String))
            dt.Columns.Add(KEY_DISPLAY_ANGLE, GetType(Integer))
            dt.Columns.Add(KEY_DOC_ANGLE, GetType(Integer))
            dt.Columns.Add("DOC_ID", GetType(String))
            dt.Columns.Add(KEY_ALLOW_CHECK_TEXT, GetType(String))
            dt.Columns.Add(KEY_IMAGE_FORMAT, GetType(Integer))
            dt.Columns.Add(KEY_LUMINANCE_CUT_OFF, GetType(Integer))
            dt.AcceptChanges()
            GetEmptyTableEtcTable = dt
        End Function

        ''' <summary>
        ''' Reads the column from the first row only, trimmed. A missing or empty table gives "",
        ''' and "" &amp; turns DBNull into "".
        ''' </summary>
        Private Function GetPatentInfo_Ver4_9(ByVal strKey As String, Optional ByVal blnWide As Boolean = False) As String
            If m_dtPatentInfo_Work Is Nothing OrElse m_dtPatentInfo_Work.Rows.Count = 0 Then
                Return ""
            End If
            Dim strResult As String = Trim("" & m_dtPatentInfo_Work.Rows.Item(0).Item(strKey))
            Return strResult
        End Function

        ''' <summary>
        ''' Runs only on an empty table. It adds the single row that the readers expect, marked with
        ''' the true value in IS_TOKKYO and given the default fee ID.
        ''' </summary>
        Private Sub SetDefaultDtPatentInfo()
            If m_dtPatentInfo_Work.Rows.Count = 0 Then
                m_dtPatentInfo_Work.Rows.Add(m_dtPatentInfo_Work.NewRow)
                m_dtPatentInfo_Work.Rows(0).Item("IS_TOKKYO") = clsUtil_CW.ConvBlnToStr(True)
                m_dtPatentInfo_Work.Rows(0).Item("FEE_PAYMENT") = GetDefaultFeeID()
                m_dtPatentInfo_Work.AcceptChanges()
            End If
        End Sub

        ''' <summary>
        ''' Takes the ID of the first fee-payment row whose SHOW_STAMP is the true value, or "" when
        ''' none matches.
        ''' </summary>
        Private Function GetDefaultFeeID() As String
            Dim strResult As String = ""
            Dim adrFee As DataRow() = modAddInDBMng_StartUpCW.m_dtFeePayment.Select("SHOW_STAMP " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
            If adrFee.Length > 0 Then
                strResult = "" & adrFee(0).Item("ID")
            End If
            Return strResult
        End Function

        ''' <summary>
        ''' Moves figure and table images stored as RTF in the work tables into image objects.
        ''' Figures are registered under their IDX, and table-type images are placed in a document
        ''' by caption lookup. Any exception stops the remaining rows and only sets m_blnConvErr.
        ''' </summary>
        Private Sub ConvertDataFromVer4_0()
            Dim ddNew As DocData
            Dim dr As DataRow
            Dim intCnt As Integer
            Dim img As ImageInfo
            Dim tmpfile As clsUtil_CW.TempFile

            Try
                ddNew = New DocData(m_frmOwner, "", True, True, True, False, False, False)

                For intCnt = 0 To m_dtFigure_Work.Rows.Count - 1
                    dr = m_dtFigure_Work.Rows.Item(intCnt)
                    tmpfile = ConvRtfToTempImage("" & dr.Item("IMAGE"))
                    img = New ImageInfo(IMAGE_TYPE.Figure, tmpfile, ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, True)
                    img.Text = "" & dr.Item("TEXT")
                    SetFigureImage(CStr(dr.Item("IDX")), img)
                Next

                For intCnt = 0 To m_dtTableEtc_Work.Rows.Count - 1
                    dr = m_dtTableEtc_Work.Rows.Item(intCnt)
                    tmpfile = ConvRtfToTempImage("" & dr.Item("IMAGE"))
                    img = New ImageInfo(ConvTableEtcToImageType(CType(CInt(dr.Item("ID")), TABLE_ETC)), tmpfile, ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, True)
                    ConvertTableEtcDataFromVer4_6(CInt(dr.Item("ID")), CInt(dr.Item("IDX")), img)
                Next
            Catch ex As Exception
                m_blnConvErr = True
            End Try
        End Sub

        ''' <summary>
        ''' Converts the temp file of every figure and table image to grayscale, skipping images
        ''' without one. Any failure sets m_blnConvErr and leaves the remaining images unconverted.
        ''' </summary>
        Private Sub ConvertImageFromVer4_3()

            Dim img As ImageInfo
            Dim dimg As DocDataImage

            Try
                For Each dimg In m_lstImgFigure
                    img = dimg.Image
                    If img.TempFile IsNot Nothing Then
                        img.TempFile = ConvertTempImageToGrayScale(img.TempFile.FileName)
                    End If
                Next

                For Each dimg In m_lstImgTableEtc
                    img = dimg.Image
                    If img.TempFile IsNot Nothing Then
                        img.TempFile = ConvertTempImageToGrayScale(img.TempFile.FileName)
                    End If
                Next
            Catch ex As Exception
                m_blnConvErr = True
            End Try
        End Sub

        ''' <summary>
        ''' Looks for the image caption in the claim, summary and specification text. Or does not
        ''' short-circuit, so all three are searched and an image whose caption appears in several
        ''' documents is attached to each. An image found nowhere goes to the specification.
        ''' </summary>
        Private Sub ConvertTableEtcDataFromVer4_6(ByVal intID As Integer, ByVal intIdx As Integer, ByVal img As ImageInfo)
            Dim adr As DataRow()
            Dim blnFound As Boolean = False

            adr = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("CLAIM", False))
            blnFound = ConvertTableEtcDataFromVer4_6_Sub(adr, "CLAIM", intID, intIdx, img)

            adr = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SUMMARY", False))
            blnFound = blnFound Or ConvertTableEtcDataFromVer4_6_Sub(adr, "SUMMARY", intID, intIdx, img)

            adr = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SPECIFICATION", False))
            blnFound = blnFound Or ConvertTableEtcDataFromVer4_6_Sub(adr, "SPECIFICATION", intID, intIdx, img)

            If blnFound = False Then
                SetTableEtcImage("SPECIFICATION", intID, CStr(intIdx), img)
            End If
        End Sub

        ''' <summary>
        ''' Joins the TEXT of all matching rows with LF, then looks for the caption, such as 【表1】,
        ''' without regard to case. When it is found, the image is attached to that document and
        ''' True is returned.
        ''' </summary>
        Private Function ConvertTableEtcDataFromVer4_6_Sub(ByVal adr As DataRow(), ByVal strDoc As String, ByVal intID As Integer, ByVal intIdx As Integer, ByVal img As ImageInfo) As Boolean
            Dim strDocText As String = ""
            Dim strCaption As String
            Dim blnFound As Boolean = False

            For Each dr As DataRow In adr
                strDocText &= "" & dr.Item("TEXT") & vbLf
            Next
            strCaption = "【" & GetTableEtcNo(intID, CStr(intIdx)) & "】"
            If InStr(strDocText, strCaption, CompareMethod.Text) > 0 Then
                SetTableEtcImage(strDoc, intID, CStr(intIdx), img)
                blnFound = True
            End If
            Return blnFound
        End Function
#End Region
    End Class
#End Region

End Class

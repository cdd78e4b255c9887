' Keeps per-document state in m_dicDocInfo, keyed by the IDs APPLICATION, SPECIFICATION, CLAIM and
' SUMMARY that SetInit registers. Getters return empty text or Nothing for unregistered IDs, and
' the pseudo-ID FIGURE is built from the figure image list instead of the dictionary. Two shared
' helpers rewrite HTML body text: AutoSeparateParagraph splits plain or <br>-broken text into
' paragraphs at headings, numbered items and sentence ends, and ResetParagraphNo renumbers
' 【0001】-style paragraph markers. CreateData either starts an empty document or loads a file. The
' Ver4_x routines move figure and table images out of older work tables and record failures in
' m_blnConvErr instead of throwing.
Imports System.Text.RegularExpressions
Imports System.Web

Partial Public Class clsPatStory_DocCommon_CW

    '■■■DocDataクラス宣言■■■
    Partial Public Class DocData
        Implements IDisposable

#Region "Pluginバージョンアップでの互換処理"
#Region "Ver.4.3での互換処理"
#End Region

#End Region

#Region "１．データ本体"
#End Region

#Region "プロパティ関連"
        ''' <summary>
        ''' Only replaces an entry for an ID that is already registered; an unknown ID is ignored,
        ''' so new IDs cannot be added this way.
        ''' </summary>
        Public Sub SetDocInfo(ByVal strDocID As String, ByVal dif As DocInfo)
            If m_dicDocInfo.ContainsKey(strDocID) Then
                m_dicDocInfo(strDocID) = dif
            End If
        End Sub
#End Region

#Region "文字列処理関連"
        ''' <summary>
        ''' Rebuilds a body as paragraphs. CR marks a paragraph boundary and LF marks a line break
        ''' inside a paragraph. Each CR-separated piece goes through AddParagraphTag, and the LFs
        ''' left over become &lt;br&gt;. Example: segments 技术领域 / ABC。 / DEF become three pieces,
        ''' because the first holds a heading word and the second ends with 。 before non-blank text.
        ''' </summary>
        Public Shared Function AutoSeparateParagraph(ByVal strBody As String, ByVal blnIsSpecification As Boolean _
                                                     , Optional ByVal blnRemoveOrgParaNo As Boolean = False) As String
            ' Test on the visible text only, with tags stripped and entities decoded, so a body
            ' made only of empty markup or whitespace yields "".
            If clsUtil_CW.TrimMultiLine(HttpUtility.HtmlDecode(Regex.Replace("" & strBody, "<[^>]+>", ""))) = "" Then
                Return ""
            End If
            Dim strRet As String
            Dim strText As String
            Dim lines() As String
            Dim blnEndParaNo As Boolean
            Dim blnEndDoc As Boolean
            strText = clsUtil_CW.ConvCrLfToLf(strBody)
            ' When the source already uses <br> tags, raw newlines are only formatting, so they
            ' are dropped and each <br> becomes the LF line break instead.
            If Regex.IsMatch("" & strText, "<br(\s+[^>]*)?/?>", RegexOptions.IgnoreCase) = True Then
                strText = Replace(strText, vbLf, "")
                strText = Regex.Replace("" & strText, "<br(\s+[^>]*)?/?>", vbLf, RegexOptions.IgnoreCase)
            End If
            ' Collapses runs of CR so that consecutive CRs make only one empty split element.
            strText = Regex.Replace("" & strText, "\r+", vbCr)
            strText = clsUtil_CW.TrimMultiLine(strText)
            lines = Split(strText, vbCr)
            strRet = ""
            blnEndParaNo = False
            blnEndDoc = False
            Dim intLine As Integer
            For intLine = 0 To lines.Length - 1
                Dim strLine As String
                Dim strLine2 As String
                ' Trailing whitespace, including trailing LFs, and leading LFs are removed, and
                ' inner LF runs are collapsed, so the split below gives no empty segments from
                ' repeated breaks.
                strLine = Regex.Replace("" & lines(intLine), "\s+$", "")
                strLine2 = Regex.Replace("" & strLine, "^\n+", "")
                Dim ls() As String = Split(Regex.Replace("" & strLine2, "\n+", vbLf), vbLf)
                Dim strBuf As String
                strBuf = ""
                Dim ls1 As Integer
                For ls1 = 0 To ls.Length - 1
                    Dim strLs1 As String
                    strLs1 = "" & ls(ls1)
                    strBuf = strBuf & strLs1
                    ' The last segment of a line gets no separator; the CR split of the outer loop
                    ' already ends it.
                    If ls1 < ls.Length - 1 Then
                        Dim strLs2 As String
                        strLs2 = "" & ls(ls1 + 1)
                        ' A segment ending in 书, or holding any heading keyword such as 技术领域 or
                        ' 说明, always ends its paragraph. A segment holding any whitespace
                        ' character does too.
                        If Regex.IsMatch("" & strLs1, "书$") = True Or Regex.IsMatch("" & strLs1, "说\s*明\s*书\s*摘\s*要|摘要|摘\s*要\s*附\s*图|权\s*利\s*要\s*求\s*书|" &
                                                                      "权利要求|说\s*明\s*书|说明|技术领域|背景技术|" &
                                                                      "发明内容|实用新型内容|附图说明|具体实施方式|" &
                                                                      "发明名称|附图标记说明|符号说明|说\s*明\s*书\s*附\s*图|说明书附图") Then
                            GoTo NEXTPARA
                        ElseIf Regex.IsMatch("" & strLs1, "\s+") = True Then
                            GoTo NEXTPARA
                        End If
                        ' The next segment starting with a number and period, as in "2.", opens a
                        ' new paragraph for a numbered item.
                        If Regex.IsMatch("" & strLs2, "^\d+\.") = True Then
                            GoTo NEXTPARA
                        ElseIf Regex.IsMatch("" & strLs1, "。$") = True AndAlso Regex.IsMatch("" & strLs2, "[^\s*]") Then
                            GoTo NEXTPARA
                        ElseIf Regex.IsMatch("" & strLs2, "说\s*明\s*书\s*摘\s*要|摘要|摘\s*要\s*附\s*图|权\s*利\s*要\s*求\s*书|" &
                                                                      "权利要求|说\s*明\s*书|说明|技术领域|背景技术|" &
                                                                      "发明内容|实用新型内容|附图说明|具体实施方式|" &
                                                                      "发明名称|附图标记说明|符号说明|说\s*明\s*书\s*附\s*图|说明书附图") = True Then
' Label reached both by falling into this branch and by the GoTo jumps above; every path here
' appends CR, a paragraph boundary.
NEXTPARA:
                            strBuf = strBuf & vbCr
                        Else
                            ' Otherwise the segments stay in one paragraph, joined by a line
                            ' break.
                            strBuf = strBuf & vbLf
                        End If
                    End If
                Next

                Dim lines2() As String
                lines2 = Split(strBuf, vbCr)
                Dim strLine3 As String
                For Each strLine3 In lines2
                    strRet = strRet & AddParagraphTag(strLine3)
                Next
            Next
            ' Newlines next to <p> or </p> tags are dropped first, so only breaks inside paragraph
            ' text turn into <br> on the next step.
            strRet = Regex.Replace("" & strRet, "\n+(</?p(\s+[^>]*)?>)", "$1", RegexOptions.IgnoreCase)
            strRet = Regex.Replace("" & strRet, "(</?p(\s+[^>]*)?>)\n+", "$1", RegexOptions.IgnoreCase)
            strRet = Replace(strRet, vbLf, "<br>") '★20151118
            Return strRet
        End Function

        ''' <summary>
        ''' Removes the old numeric markers and puts a fresh &lt;p&gt;【0001】&lt;/p&gt; marker,
        ''' counting up, before each paragraph that carries no other 【...】 label. Example:
        ''' &lt;p&gt;【0005】&lt;/p&gt;&lt;p&gt;A&lt;/p&gt;&lt;p&gt;【技术领域】&lt;/p&gt;&lt;p&gt;B&lt;/p&gt;
        ''' becomes
        ''' &lt;p&gt;【0001】&lt;/p&gt;&lt;p&gt;A&lt;/p&gt;&lt;p&gt;【技术领域】&lt;/p&gt;&lt;p&gt;【0002】&lt;/p&gt;&lt;p&gt;B&lt;/p&gt;.
        ''' </summary>
        Public Shared Function ResetParagraphNo(ByVal strBody As String) As String
            Dim strSrc As String
            strSrc = strBody

            ' Paragraphs holding only a number marker are removed whole; the next line then strips
            ' any number marker left inside other text.
            strSrc = Regex.Replace("" & strSrc, "<p(\s+[^>]*)?>\s*【\d+】\s*</p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
            strSrc = Regex.Replace("" & strSrc, "【\d+】", "", RegexOptions.IgnoreCase)
            strSrc = clsPatStory_DocCommon_CW.RemoveEmptyParagraph(strSrc, True)
            ' Attributes are dropped from opening tags so the split on the exact string "<p>"
            ' below finds every paragraph.
            strSrc = Regex.Replace("" & strSrc, "<p(\s+[^>]*)?>", "<p>", RegexOptions.IgnoreCase)
            ' Figure, table, formula and patent-literature references such as 【图1】 have their
            ' brackets masked with placeholder sequences. They then do not count as a 【...】 label
            ' and do not stop numbering, and the end of the method restores them.
            strSrc = Regex.Replace("" & strSrc, "【(?<NET_ITEM>([图表化数]|公式|非?专利文献)\d+[^】]*)】", "｛＠｛＃｛＠｛${NET_ITEM}｝＃｝＠｝＃｝")
            Dim lines() As String
            lines = Split(strSrc, "<p>")
            Dim strRet As String
            strRet = ""
            Dim lineNo As Integer
            lineNo = 1
            Dim li As Integer
            For li = 0 To lines.Length - 1
                Dim strLine As String
                strLine = lines(li)
                ' The piece before the first <p> is dropped when blank. When it is not blank it is
                ' kept as a paragraph but never numbered, because the number check needs li > 0.
                If li = 0 AndAlso clsUtil_CW.TrimMultiLine(strLine) = "" Then
                Else
                    strLine = Regex.Replace("" & strLine, "</?p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
                    If li > 0 AndAlso Regex.IsMatch("" & strLine, "【[^】]+】") = False Then
                        ' Format gives four digits, so 1 becomes 0001; past 9999 the number simply
                        ' grows wider.
                        strRet = strRet & "<p>【" & Format(lineNo, "0000") & "】</p>"
                        lineNo = lineNo + 1
                    End If
                    strRet = strRet & "<p>" & strLine & "</p>"
                End If
            Next
            strRet = Replace(strRet, "｛＠｛＃｛＠｛", "【")
            strRet = Replace(strRet, "｝＃｝＠｝＃｝", "】")
            Return strRet
        End Function
#End Region

#Region "メソッド"
#Region "Get/Set処理関連"
        ''' <summary>
        ''' FIGURE is answered before the dictionary lookup because it is not a registered ID. An
        ''' unknown ID gives "", and an empty body falls back to the default only when the flag is
        ''' set.
        ''' </summary>
        Public Function GetDocBody(ByVal strDocID As String, Optional ByVal blnDefaultBodyIfEmpty As Boolean = False) As String
            Select Case strDocID
                Case "FIGURE"
                    Return Me.GetFigureBody()
            End Select
            Dim ds As DocInfo
            Dim strBody As String
            If m_dicDocInfo.ContainsKey(strDocID) = True Then
                ds = m_dicDocInfo(strDocID)
                strBody = ds.Body
            Else
                Return ""
            End If
            If strBody = "" AndAlso blnDefaultBodyIfEmpty = True Then
                Return Me.GetDefaultDocBody(strDocID)
            Else
                Return strBody
            End If
        End Function
        ''' <summary>
        ''' Only APPLICATION, SPECIFICATION, CLAIM, SUMMARY and SUMMARYFIG have defaults; any other
        ''' ID gives "". The exception list is passed on only for SPECIFICATION.
        ''' </summary>
        Public Function GetDefaultDocBody(ByVal strDocID As String, Optional ByVal lstExceptionID As List(Of String) = Nothing) As String
            Select Case strDocID
                Case "APPLICATION"
                    Return Me.GetDefaultApplicationBody()
                Case "SPECIFICATION"
                    Return Me.GetDefaultSpecificationBody(lstExceptionID)
                Case "CLAIM"
                    Return Me.GetDefaultClaimBody()
                Case "SUMMARY"
                    Return Me.GetDefaultSummaryBody()
                Case "SUMMARYFIG"
                    Return "摘要附图" & vbCrLf
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Unknown IDs are ignored. The undo buffer is seeded with the new body only while the
        ''' DocInfo reports that it cannot undo, so an existing undo history is not overwritten.
        ''' </summary>
        Public Sub SetDocBody(ByVal strDocID As String, ByVal strBody As String, Optional blnSetUndoBuffer As Boolean = True)
            If m_dicDocInfo.ContainsKey(strDocID) = True Then
                Dim ds As DocInfo
                ds = m_dicDocInfo(strDocID)
                ds.Body = strBody
                If blnSetUndoBuffer = True Then
                    If ds.CanUndo = False Then
                        ds.SetUndoBuffer(strBody, "", False)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Lists the figures ordered by Key, but each centred caption shows the figure's Idx after
        ''' the 图 prefix.
        ''' </summary>
        Public Function GetFigureBody() As String
            Dim strRet As String
            strRet = ""
            strRet = strRet & "<p>说明书附图</p>"
            Dim lstStr As List(Of String)
            lstStr = m_lstImgFigure.OrderBy(Function(img As DocDataImage) img.Key).Select(Of String)(Function(img As DocDataImage) img.Idx).ToList
            Dim strItem As String
            For Each strItem In lstStr
                strRet = strRet & "<p style=""text-align: center; "">图" & strItem & "</p>"
            Next
            Return strRet
        End Function
#End Region

#Region "メソッド_情報保持"
        ''' <summary>
        ''' The flag reaches GetDocBody, so an empty body can be converted from its default text.
        ''' </summary>
        Public Function GetDocText(ByVal strDocID As String, Optional ByVal blnDefaultTextIfEmpty As Boolean = False) As String
            Return GetDocTextFromBody(Me.GetDocBody(strDocID, blnDefaultTextIfEmpty))
        End Function
        Public Function GetDocInfo(ByVal strDocID As String) As DocInfo
            If m_dicDocInfo.ContainsKey(strDocID) = True Then
                Return m_dicDocInfo(strDocID)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' strDocID must be a registered ID; GetDocInfo returns Nothing for any other, and the call
        ''' on di would then fail.
        ''' </summary>
        Public Sub SetUndoBuffer(ByVal strDocID As String, ByVal strBody As String, Optional ByVal strBookMark As String = "")
            Dim di As DocInfo
            di = Me.GetDocInfo(strDocID)
            di.SetUndoBuffer(strBody, strBookMark, False)
        End Sub
#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' Uses the usual dispose pattern: the Dispose(Boolean) overload releases resources, and
        ''' finalization is then suppressed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            System.GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region "初期化関連"
        ''' <summary>
        ''' The data version is set to 5.1, and the dictionary is reset to exactly the four document
        ''' IDs that the other members look up.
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
        ''' An empty path builds an empty document. Otherwise the file is loaded; the two file
        ''' exceptions caught here are shown to the user only when blnShowConvMsg is set and are
        ''' otherwise swallowed, while any other exception propagates.
        ''' </summary>
        Private Sub CreateData(ByVal strFile As String, ByVal blnShowConvMsg As Boolean, ByVal blnReqImage As Boolean, ByVal blnCheckDoc As Boolean _
                               , ByVal blnIsGrayScale As Boolean, ByVal blnKeepAttrTag As Boolean, ByVal blnCheckFigImgID As Boolean)
            If strFile = "" Then
                Me.SetInit()
                Me.ClearData()
            Else
                Try
                    Me.LoadData(strFile, blnShowConvMsg, blnReqImage, blnCheckDoc, blnIsGrayScale, blnKeepAttrTag, blnCheckFigImgID)
                Catch exNotAvailable As clsPatStory_Exception_CW.FileNotAvailableException
                    If blnShowConvMsg = True Then
                        clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon_CW.DocData.New(ByVal strXML As String)", exNotAvailable)
                    End If
                Catch exNotFound As clsPatStory_Exception_CW.FileNotFoundException
                    If blnShowConvMsg = True Then
                        clsPatStory_Msg_CW.ShowErr(m_frmOwner, "clsPatStory_DocCommon_CW.DocData.New(ByVal strXML As String)", exNotFound)
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Resets memos, both image lists and every stored file name, but leaves the document
        ''' dictionary as SetInit left it.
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
        ''' AcceptChanges leaves the new row Unchanged instead of Added.
        ''' </summary>
        Private Sub SetDocBodyTable(ByVal dt As DataTable, ByVal strDocID As String, ByVal strBody As String)
            Dim dr As DataRow
            dr = dt.NewRow()
            dr("ID") = strDocID
            dr("TEXT") = strBody
            dt.Rows.Add(dr)
            dt.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Schema for figure rows keyed by IDX; the table/etc variant below adds the numeric type
        ''' ID, the owning DOC_ID and a text check column in place of the sign check column.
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
            Return dt
        End Function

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
            Return dt
        End Function
#End Region

#Region "旧バージョンデータ変換関連"
        ''' <summary>
        ''' Reads only the first row. A missing table or a table with no rows gives "", and a DBNull
        ''' value becomes "" through the string concatenation before Trim.
        ''' </summary>
        Private Function GetPatentInfo_Ver4_9(ByVal strKey As String, Optional ByVal blnWide As Boolean = False) As String
            If m_dtPatentInfo_Work Is Nothing OrElse m_dtPatentInfo_Work.Rows.Count = 0 Then
                Return ""
            End If
            Dim strRet As String
            strRet = Trim("" & m_dtPatentInfo_Work.Rows(0)(strKey))
            Return strRet
        End Function

        ''' <summary>
        ''' Adds the single default row only when the table has no rows, marking IS_TOKKYO as true
        ''' and taking the fee ID from GetDefaultFeeID.
        ''' </summary>
        Private Sub SetDefaultDtPatentInfo()
            If m_dtPatentInfo_Work.Rows.Count = 0 Then
                m_dtPatentInfo_Work.Rows.Add(m_dtPatentInfo_Work.NewRow())
                m_dtPatentInfo_Work.Rows(0)("IS_TOKKYO") = clsUtil_CW.ConvBlnToStr(True)
                m_dtPatentInfo_Work.Rows(0)("FEE_PAYMENT") = Me.GetDefaultFeeID()
                m_dtPatentInfo_Work.AcceptChanges()
            End If
        End Sub

        ''' <summary>
        ''' Returns the ID of the first fee-payment row whose SHOW_STAMP equals the true string, or
        ''' "" when no row matches.
        ''' </summary>
        Private Function GetDefaultFeeID() As String
            Dim adr() As DataRow
            Dim strRet As String = ""
            adr = modPatStoryCW.m_dtFeePayment.Select("SHOW_STAMP " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
            If adr.Length > 0 Then
                strRet = "" & adr(0)("ID")
            End If
            Return strRet
        End Function

        ''' <summary>
        ''' Each figure row's RTF IMAGE is converted to a temporary image and registered under its
        ''' IDX. Each table row is handed to ConvertTableEtcDataFromVer4_6 so it is attached to the
        ''' document that cites it.
        ''' </summary>
        Private Sub ConvertDataFromVer4_0()
            Dim dd As DocData
            Dim dr As DataRow
            Dim img As ImageInfo
            Dim tmp As clsUtil_CW.TempFile
            Dim intFig As Integer
            Dim intTbl As Integer
            Try
                dd = New DocData(m_frmOwner, "", True, True, True, False, False, False)
                For intFig = 0 To m_dtFigure_Work.Rows.Count - 1
                    dr = m_dtFigure_Work.Rows(intFig)
                    tmp = clsPatStory_Common_CW_BL.ConvRtfToTempImage("" & dr("IMAGE"))
                    img = New ImageInfo(clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure, tmp, ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, True)
                    img.Text = "" & dr("TEXT")
                    Me.SetFigureImage(CStr(dr("IDX")), img)
                Next
                For intTbl = 0 To m_dtTableEtc_Work.Rows.Count - 1
                    dr = m_dtTableEtc_Work.Rows(intTbl)
                    tmp = clsPatStory_Common_CW_BL.ConvRtfToTempImage("" & dr("IMAGE"))
                    img = New ImageInfo(clsPatStory_Common_CW_BL.ConvTableEtcToImageType(CType(dr("ID"), clsPatStory_Common_CW_BL.TABLE_ETC)), tmp, ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, True)
                    Me.ConvertTableEtcDataFromVer4_6(CInt(dr("ID")), CInt(dr("IDX")), img)
                Next
            Catch ex As Exception
                m_blnConvErr = True
            End Try
        End Sub

        ''' <summary>
        ''' Replaces each figure and table image's temporary file with a grayscale copy. Images with
        ''' no temporary file are skipped, and the first exception flags the error and stops the
        ''' rest.
        ''' </summary>
        Private Sub ConvertImageFromVer4_3()
            Dim img As ImageInfo
            Dim ddiFigure As DocDataImage
            Dim ddiTableEtc As DocDataImage
            Try
                For Each ddiFigure In m_lstImgFigure
                    img = ddiFigure.Image
                    If img.TempFile IsNot Nothing Then
                        img.TempFile = Me.ConvertTempImageToGrayScale(img.TempFile.FileName)
                    End If
                Next
                For Each ddiTableEtc In m_lstImgTableEtc
                    img = ddiTableEtc.Image
                    If img.TempFile IsNot Nothing Then
                        img.TempFile = Me.ConvertTempImageToGrayScale(img.TempFile.FileName)
                    End If
                Next
            Catch ex As Exception
                m_blnConvErr = True
            End Try
        End Sub

        ''' <summary>
        ''' Or, not OrElse, is used, so all three documents are always checked: an image cited in
        ''' several documents is registered for each one. An image cited in none is given to
        ''' SPECIFICATION.
        ''' </summary>
        Private Sub ConvertTableEtcDataFromVer4_6(ByVal intID As Integer, ByVal intIdx As Integer, ByVal img As ImageInfo)
            Dim adr() As DataRow
            Dim blnFound As Boolean = False
            adr = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("CLAIM", False))
            blnFound = Me.ConvertTableEtcDataFromVer4_6_Sub(adr, "CLAIM", intID, intIdx, img)
            adr = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SUMMARY", False))
            blnFound = blnFound Or Me.ConvertTableEtcDataFromVer4_6_Sub(adr, "SUMMARY", intID, intIdx, img)
            adr = m_dtCommonDoc_Work.Select("ID " & clsUtil_CW.ConvSQLChar_WhereEqual("SPECIFICATION", False))
            blnFound = blnFound Or Me.ConvertTableEtcDataFromVer4_6_Sub(adr, "SPECIFICATION", intID, intIdx, img)
            If blnFound = False Then
                Me.SetTableEtcImage("SPECIFICATION", intID, CStr(intIdx), img)
            End If
        End Sub

        ''' <summary>
        ''' All TEXT rows of the document are joined with LF and searched for the bracketed table
        ''' number. Because the comparison is textual, case is ignored, and a match registers the
        ''' image for strDoc.
        ''' </summary>
        Private Function ConvertTableEtcDataFromVer4_6_Sub(ByVal adr() As DataRow, ByVal strDoc As String, ByVal intID As Integer, ByVal intIdx As Integer, ByVal img As ImageInfo) As Boolean
            Dim blnRet As Boolean
            Dim strTag As String
            Dim strText As String = ""
            blnRet = False
            Dim dr As DataRow
            For Each dr In adr
                strText = strText & ("" & dr("TEXT") & vbLf)
            Next
            strTag = "【" & clsPatStory_Common_CW_BL.GetTableEtcNo(intID, CStr(intIdx)) & "】"
            If InStr(strText, strTag, CompareMethod.Text) > 0 Then
                Me.SetTableEtcImage(strDoc, intID, CStr(intIdx), img)
                blnRet = True
            End If
            Return blnRet
        End Function
#End Region

#End Region

    End Class

End Class

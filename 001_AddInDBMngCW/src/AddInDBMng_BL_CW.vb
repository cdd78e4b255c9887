' Shared entry points that run term-database, Excel-file and thesaurus operations and report each
' outcome by filling an AddInDB_BL_CW.DBResult and writing it with SaveXml to m_strResultXML. The
' return value mostly tells whether the call completed, while availability, rows and messages
' travel in the DBResult. Methods on the term database connect with
' clsPatStory_DBCommon_CW.DBConnect, owned by a WordWindow around m_hWndZ, and disconnect in
' Finally. GetNexClaimSQL and GetNexDispSQL build keyword lists with subMakeList, score stored
' sentences, and keep strong hits plus weaker held hits; they fall back to the held hits when too
' few documents qualify, and SearchNext5 turns hits into sentence-context samples.
Imports System.Text
Imports System.Text.RegularExpressions
Imports AddInDBMng_CW.AddInDB_BL_CW
Imports AddInDBMng_CW.clsNexData2_CWn

Public Class AddInDBMng_BL_CW
    Private Shared Property test_suu As Integer

    ''' <summary>
    ''' 単語間切り文字
    ''' </summary>
    ''' <remarks></remarks>
    Public Const WORD_DELIMITER = " "

    ''' <summary>
    ''' テーブル:仕様ヘッダーのエイリアス
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TABLE_SPEC_HEADER_ALIAS = "A"

    ''' <summary>
    ''' テーブル:仕様のエイリアス
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TABLE_SPECIFICATION_ALIAS = "B"

#Region "DB構築"

    ''' <summary>
    ''' DB接続可否チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AbailableDB() As Boolean
        ' Opens the term database at DRALARATermDB.DBPath only to learn whether a connection can
        ' be made, and treats a Nothing connection as unavailable. The answer goes into the
        ' DBResult, and the function returns True either way, so callers must read Available
        ' rather than the return value. False comes only from an exception, and an exception
        ' before SaveXml leaves no result written. The connection is closed in Finally.
        Dim objDB As clsDB_MDB_CW = Nothing
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB
        Dim blnAvailable As Boolean

        Try

            blnAvailable = False

            objDB = clsPatStory_DBCommon_CW.DBConnect(objDBInfo.DBPath, New WordWindow(m_hWndZ), True, False, True)

            blnAvailable = (Not objDB Is Nothing)

            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.DBPath = objDBInfo.DBPath
            objReuslt.Available = blnAvailable
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.AbailableDB", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' DB設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetUpDB() As Boolean

        Try
            ' Shows dlgTermDBInfo_CW modally with the Word window as owner, and an OK button marks
            ' the database available. DBPath is taken from the dialog's DBFile whichever button
            ' closed it, so after a cancel the result carries that file with Available False. The
            ' Using block disposes the dialog even though Return leaves from inside it.
            Using obj As New dlgTermDBInfo_CW(Nothing, "", "")
                Dim dr As System.Windows.Forms.DialogResult

                Dim blnAvailable As Boolean

                dr = obj.ShowDialog(New WordWindow(m_hWndZ))
                blnAvailable = dr = Windows.Forms.DialogResult.OK

                Dim objReuslt As New AddInDB_BL_CW.DBResult
                objReuslt.DBPath = obj.DBFile
                objReuslt.Available = blnAvailable
                objReuslt.SaveXml(m_strResultXML)

                Return True
            End Using
        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.SetUpDB", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        End Try

    End Function

#End Region

#Region "DB参照"

    ''' <summary>
    ''' DB参照
    ''' </summary>
    ''' <param name="strSQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataTable(ByVal strSQL As String, Optional blnCheckLimit As Boolean = False) As Boolean

        ' Runs the caller's SQL text unchanged against the term database and returns the rows as
        ' table "DATA". With blnCheckLimit, more than 1000 rows marks the result unavailable, sets
        ' a message whose {0} is filled with 1000, and omits the table. For example, 1001 rows
        ' give no DATA table, while 1000 rows are returned in full. Without the flag there is no
        ' limit. False means the connection failed or an exception was caught.
        Dim objDB As clsDB_MDB_CW = Nothing
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB

        Try

            objDB = clsPatStory_DBCommon_CW.DBConnect(objDBInfo.DBPath, New WordWindow(m_hWndZ), True, False, True)

            If objDB Is Nothing Then Return False

            Dim dt = objDB.GetDataTable(strSQL)

            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.DBPath = objDBInfo.DBPath
            Dim blnAvailable = True
            If blnCheckLimit Then
                If dt.Rows.Count > 1000 Then
                    blnAvailable = False
                    objReuslt.Message = clsUtil_CW.GetStringFormat("检索结果超过{0}。" & vbCrLf & "缩减检索条件。", 1000)
                End If
            End If
            objReuslt.Available = blnAvailable
            If blnAvailable Then
                objReuslt.AddTable(dt, "DATA")
            End If
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.GetDataTable", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' 仕様文DB参照
    ''' </summary>
    ''' <param name="dtPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSpecDataTable(ByVal dtPara As DataTable, ByVal dicPara As Dictionary(Of String, String)) As Boolean

        ' Searches specification sentences joined to their headers, filtered by item and by the
        ' search rows in dtPara, then loads the figure images of the documents found. dicPara is
        ' read with its indexer, so ALL_ITEM_SQL, TARGET_ITEM_ID and the four SEARCH_* date keys
        ' must all be present. A missing key raises KeyNotFoundException, which is logged and
        ' returns False. The dtPara rows need the PARA_ITEM, PARA_TEXT and AND_OR_TYPE columns.
        Dim objDB As clsDB_MDB_CW = Nothing
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB
        Dim objReuslt As New AddInDB_BL_CW.DBResult

        Try

            objDB = clsPatStory_DBCommon_CW.DBConnect(objDBInfo.DBPath, New WordWindow(m_hWndZ), True, False, True)

            If objDB Is Nothing Then Return False


            Dim strALL_ITEM_CD = dicPara("ALL_ITEM_SQL")
            Dim strTARGET_ITEM_ID = dicPara("TARGET_ITEM_ID")

            Dim strSEARCH_APP_DATE_FROM = dicPara("SEARCH_APP_DATE_FROM")
            Dim strSEARCH_APP_DATE_TO = dicPara("SEARCH_APP_DATE_TO")
            Dim strSEARCH_FILE_TIME_STAMP_FROM = dicPara("SEARCH_FILE_TIME_STAMP_FROM")
            Dim strSEARCH_FILE_TIME_STAMP_TO = dicPara("SEARCH_FILE_TIME_STAMP_TO")

            Dim sbSql As New StringBuilder

            '取得データテーブル
            ' --センテンス単位
            sbSql.Remove(0, sbSql.Length)
            sbSql.Append(" SELECT ")
            sbSql.Append(" A.HEADER_ID")
            sbSql.Append(",A.DOC_NO")
            sbSql.Append(",A.SRC_FILE")
            sbSql.Append(",B.ID")
            sbSql.Append(",B.ITEM_ID")
            sbSql.Append(",B.PARAGRAPH_NO")
            sbSql.Append(",B.SENTENCE_NO")
            sbSql.Append(",B.EX_SENTENCE")
            sbSql.Append(" FROM T_SPEC_HEADER " & TABLE_SPEC_HEADER_ALIAS)
            sbSql.Append(" INNER JOIN T_SPEC " & TABLE_SPECIFICATION_ALIAS)
            sbSql.Append(" ON " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID = " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID")
            sbSql.Append(" WHERE ")
            ' A non-empty TARGET_ITEM_ID restricts the search to that one item through
            ' ConvSQLChar_WhereEqual. Otherwise ALL_ITEM_SQL is pasted verbatim into IN ( ), so it
            ' has to be a ready-made SQL value list.
            If strTARGET_ITEM_ID <> "" Then
                sbSql.Append(TABLE_SPECIFICATION_ALIAS & ".ITEM_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strTARGET_ITEM_ID, False))
            Else
                sbSql.Append(TABLE_SPECIFICATION_ALIAS & ".ITEM_ID IN (" & strALL_ITEM_CD & ")")
            End If
            'AND OR SEARCH_KEYWORDS
            For Each drPara In dtPara.Rows.Cast(Of DataRow).Where(Function(r) r("PARA_ITEM") = "SEARCH_KEYWORDS")
                ' Each SEARCH_KEYWORDS row adds its own AND clause on B.EX_SENTENCE, built by
                ' GetLikeSQL_MDB with matching on both sides and with that row's AND_OR_TYPE, so
                ' several rows narrow the result together. SEARCH_PATENT_NAME rows do the same on
                ' A.PATENT_NAME.
                sbSql.Append(" AND " & clsUtil_CW.GetLikeSQL_MDB(TABLE_SPECIFICATION_ALIAS & ".EX_SENTENCE", drPara("PARA_TEXT"), clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, drPara("AND_OR_TYPE")))
            Next
            For Each drPara In dtPara.Rows.Cast(Of DataRow).Where(Function(r) r("PARA_ITEM") = "SEARCH_PATENT_NAME")
                sbSql.Append(" AND " & clsUtil_CW.GetLikeSQL_MDB(TABLE_SPEC_HEADER_ALIAS & ".PATENT_NAME", drPara("PARA_TEXT"), clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, drPara("AND_OR_TYPE")))
            Next
            '出願人・発明者
            For Each drPara In dtPara.Rows.Cast(Of DataRow).Where(Function(r) r("PARA_ITEM") = "SEARCH_APPLICANT")
                ' Applicant and inventor rows filter through GetWhereInParaSQL. It returns
                ' complete " AND A.HEADER_ID ... IN (subquery)" clauses against the link table and
                ' the master table, so no connector is appended here before them.
                sbSql.Append(GetWhereInParaSQL(drPara("PARA_TEXT"), "T_APPLICANT", "M_APPLICANT", "APPLICANT_ID", "APPLICANT_NAME", drPara("AND_OR_TYPE")))
            Next
            For Each drPara In dtPara.Rows.Cast(Of DataRow).Where(Function(r) r("PARA_ITEM") = "SEARCH_INVENTOR")
                sbSql.Append(GetWhereInParaSQL(drPara("PARA_TEXT"), "T_INVENTOR", "M_INVENTOR", "INVENTOR_ID", "INVENTOR_NAME", drPara("AND_OR_TYPE")))
            Next
            ' Ordering by header, item, paragraph and sentence returns each document's sentences
            ' in reading order.
            sbSql.Append(" ORDER BY")
            sbSql.Append(" " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID")
            sbSql.Append("," & TABLE_SPECIFICATION_ALIAS & ".ITEM_ID")
            sbSql.Append("," & TABLE_SPECIFICATION_ALIAS & ".PARAGRAPH_NO")
            sbSql.Append("," & TABLE_SPECIFICATION_ALIAS & ".SENTENCE_NO")

            Dim dt = objDB.GetDataTable(sbSql.ToString)

            ' Unlike GetDataTable, the 1000-row limit always applies here. Over the limit, the
            ' method saves a result with Available False and the message, skips the image query
            ' and still returns True. Finally closes the connection.
            If dt.Rows.Count > 1000 Then
                objReuslt.Available = False
                objReuslt.Message = clsUtil_CW.GetStringFormat("检索结果超过{0}。" & vbCrLf & "缩减检索条件。", 1000)
                objReuslt.SaveXml(m_strResultXML)
                Return True
            End If

            objReuslt.AddTable(dt, "SPEC_DATA")

            '取得添付図テーブル
            ' --検索結果のヘッダーIDをテーブルより取得
            Dim header_id_str = Join(dt.Rows.Cast(Of DataRow).Select(Function(r) CStr("" & r("HEADER_ID"))).Distinct.ToArray, ",")

            ' header_id_str holds the distinct HEADER_ID values of the hits joined with commas, so
            ' rows with headers 5, 5 and 9 give "5,9". The "" & prefix turns a DBNull into an
            ' empty string before CStr.
            sbSql.Remove(0, sbSql.Length)
            sbSql.Append(" SELECT ")
            sbSql.Append(" HEADER_ID")
            sbSql.Append(",IMG_NO")
            sbSql.Append(",IMG_FILE_NAME")
            sbSql.Append(" FROM T_SPEC_IMAGE")
            ' Only images whose IMG_TYPE equals the numeric value of IMAGE_TYPE.Figure are loaded.
            ' That value is 0, from its position in the enum.
            sbSql.Append(" WHERE IMG_TYPE " & clsUtil_CW.ConvSQLNum_WhereEqual(CInt(IMAGE_TYPE.Figure), False))

            sbSql.Append(" AND   HEADER_ID IN (")
            sbSql.Append(" SELECT ")
            sbSql.Append(" " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID")
            sbSql.Append(" FROM T_SPEC_HEADER " & TABLE_SPEC_HEADER_ALIAS)
            sbSql.Append(" INNER JOIN T_SPEC " & TABLE_SPECIFICATION_ALIAS)
            sbSql.Append(" ON " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID = " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID")
            sbSql.Append(" WHERE ")
            ' With no hits the header list is empty, and "IN ()" would not be valid SQL, so a
            ' comparison with -1 keeps the subquery well formed.
            If header_id_str = "" Then
                sbSql.Append(" A.HEADER_ID = -1")
            Else
                sbSql.Append(" " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID IN (" & header_id_str & ")")
            End If
            sbSql.Append(")")
            sbSql.Append(" ORDER BY")
            sbSql.Append(" T_SPEC_IMAGE.HEADER_ID")

            ' Images come back ordered by header as table SPEC_IMAGE beside SPEC_DATA. DBPath and
            ' Available True are set only after both tables have been added.
            Dim dt2 = objDB.GetDataTable(sbSql.ToString)
            objReuslt.AddTable(dt2, "SPEC_IMAGE")

            objReuslt.DBPath = objDBInfo.DBPath
            objReuslt.Available = True
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.GetSpecDataTable", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

#End Region

#Region "DB更新"

    ''' <summary>
    ''' DB更新
    ''' </summary>
    ''' <param name="lstSQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteSQLs(ByVal lstSQL As List(Of AddInDB_BL_CW.TransactSQLInfo)) As Boolean

        ' Runs a list of TransactSQLInfo steps in order inside one transaction. Query steps set a
        ' flag that decides whether later conditional steps run. Any exception rolls back every
        ' step already executed, is rethrown to the outer Catch and logged, and makes the method
        ' return False without writing a result. On success the result only reports Available
        ' True.
        Dim objDB As clsDB_MDB_CW = Nothing
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB

        Try
            objDB = clsPatStory_DBCommon_CW.DBConnect(objDBInfo.DBPath, New WordWindow(m_hWndZ), True, False, True)

            If objDB Is Nothing Then Return False

            Try

                objDB.BeginTransaction()
                ' blnExec starts True, so an ExecCond step placed before any query step runs, and
                ' an ExecCondNot step placed there does not.
                Dim blnExec As Boolean = True
                For Each tsi In lstSQL
                    Dim strSQL = tsi.SQL
                    Select Case tsi.Type
                        ' A query step replaces blnExec. For IsSystemDiv it becomes True only when
                        ' a row exists and its USER_DIV converts to False; the If yields 1 or 0,
                        ' which is stored as True or False. For NoData it becomes True when there
                        ' are no rows or the first row's CNT is zero, and NullToZero counts a null
                        ' as zero. Example: a NoData count step returning CNT 0, followed by
                        ' ExecCond INSERT and ExecCondNot UPDATE, runs only the INSERT.
                        Case AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.IsSystemDiv, AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.NoData
                            Dim dt = objDB.GetDataTable(strSQL)
                            If tsi.Type = AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.IsSystemDiv Then
                                blnExec = If(dt.Rows.Count > 0 AndAlso Not clsUtil_CW.ConvStrToBln("" & dt.Rows(0)("USER_DIV")), 1, 0)
                            Else
                                blnExec = dt.Rows.Count = 0 OrElse clsUtil_CW.NullToZero(dt.Rows(0)("CNT")) = 0
                            End If

                        Case AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCond
                            If blnExec Then
                                objDB.ExecuteNonQuery(strSQL)
                            End If

                        Case AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.ExecCondNot
                            If Not blnExec Then
                                objDB.ExecuteNonQuery(strSQL)
                            End If

                        ' An unconditional step runs and resets blnExec to True, so the
                        ' conditional steps after it behave as they would at the start of the
                        ' list.
                        Case AddInDB_BL_CW.TransactSQLInfo.TRANSACT_SQL_TYPE.Execute
                            blnExec = True
                            objDB.ExecuteNonQuery(strSQL)
                    End Select
                Next
                objDB.Commit()
            Catch ex As Exception
                objDB.Rollback()
                Throw ex
            End Try
            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.DBPath = objDBInfo.DBPath
            objReuslt.Available = True
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.ExecuteSQLs", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' 仕様データインポート
    ''' </summary>
    ''' <param name="dtDoc"></param>
    ''' <param name="blnReqImage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ImportSpecData(ByVal dtDoc As DataTable, ByVal blnReqImage As Boolean) As Boolean

        ' Pairs each dtDoc row's ORG_FILE with its CONV_FILE and hands the list to
        ' dlgImportSpecDataFile_CW. The dialog is shown modally with m_hWndOwner as owner rather
        ' than m_hWndZ, and it does the import itself. OK becomes Available, and the dialog's
        ' Message is passed on. A DBNull in either column cannot convert to String, so that row
        ' ends in the Catch.
        Try

            Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB
            Dim lstFile As List(Of KeyValuePair(Of String, String))

            lstFile = (From r As DataRow In dtDoc.Rows
                    Select New KeyValuePair(Of String, String)(r("ORG_FILE"), r("CONV_FILE"))).ToList

            Dim wndOwner = New WordWindow(m_hWndOwner)

            Dim blnResult As Boolean = False
            Dim strMessage As String = ""
            Using dlg As New dlgImportSpecDataFile_CW(wndOwner, lstFile, blnReqImage)
                Dim dr = dlg.ShowDialog(wndOwner)
                blnResult = dr = Windows.Forms.DialogResult.OK
                strMessage = dlg.Message
            End Using

            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.DBPath = objDBInfo.DBPath
            objReuslt.Available = blnResult
            objReuslt.Message = strMessage
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.ImportSpecData", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        End Try

    End Function
#End Region

#Region "0000000000000000000000000000000000000000000000000 apl"

#Region "000000000000000000000000000000000000  EXCEL InPut "
    ''' <summary>
    ''' Excel File データテーブル取得
    ''' </summary>
    ''' <param name="strExcelFile"></param>
    ''' <param name="strSQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetExcelDataTable(ByVal strExcelFile As String, strSQL As String) As Boolean

        ' Opens the given Excel file through clsDB_Excel_CW, runs strSQL on it, and copies the
        ' result into a new table with the same column names but every column typed String. Each
        ' value is copied as "" & value, so a DBNull becomes an empty string and numbers or dates
        ' become their string form. The caller receives only text, in table DATA. This result sets
        ' no DBPath.
        Dim objDB As clsDB_Excel_CW = Nothing

        Try
            objDB = New clsDB_Excel_CW
            objDB.DBConnect(strExcelFile, True)
            Dim dt = objDB.GetDataTable(strSQL)
            Dim dt2 As New DataTable
            Dim lstCol As New List(Of String)
            For Each dc As DataColumn In dt.Columns
                Dim strColNm = dc.ColumnName
                dt2.Columns.Add(strColNm, GetType(String))
                lstCol.Add(strColNm)
            Next
            For Each dr As DataRow In dt.Rows
                Dim dr2 As DataRow = dt2.NewRow
                For Each strColNm In lstCol
                    dr2(strColNm) = "" & dr(strColNm)
                Next
                dt2.Rows.Add(dr2)
            Next

            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.Available = True
            objReuslt.AddTable(dt2, "DATA")
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.GetExcelDataTable", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False

        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Excel File テーブル構造取得
    ''' </summary>
    ''' <param name="strExcelFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetExcelTableSchema(ByVal strExcelFile As String) As Boolean

        ' Returns the OLE DB Tables schema of the Excel file unchanged as table DATA. Its rows
        ' describe the tables the provider exposes for the workbook, and a caller can pass those
        ' names to GetExcelDataTable.
        Dim objDB As clsDB_Excel_CW = Nothing

        Try
            objDB = New clsDB_Excel_CW
            objDB.DBConnect(strExcelFile, True)
            Dim dt = objDB.GetDbSchema(System.Data.OleDb.OleDbSchemaGuid.Tables)

            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.Available = True
            objReuslt.AddTable(dt, "DATA")
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.GetExcelTableSchema", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

#End Region

#Region "000000000000000000000000000000000000  DB copy "

#Region "00000000000000000000000000000000000 CadID WHERE "
    ''' <summary>
    ''' 指定テーブルSELECT SQL生成
    ''' </summary>
    ''' <param name="strParas"></param>
    ''' <param name="strTblName"></param>
    ''' <param name="strMastreName"></param>
    ''' <param name="strItemID"></param>
    ''' <param name="strItemName"></param>
    ''' <param name="strAndOr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetWhereInParaSQL(ByVal strParas As String, ByVal strTblName As String _
                                             , ByVal strMastreName As String _
                                             , ByVal strItemID As String _
                                             , ByVal strItemName As String _
                                             , ByVal strAndOr As String) As String

        ' Builds one or more " AND A.HEADER_ID [NOT] IN (subquery)" clauses. They match headers
        ' that strTblName links, through strItemID, to master rows whose strItemName matches the
        ' words. The outer query must alias T_SPEC_HEADER as A. In "OR" mode the whole text goes
        ' to GetLikeSQL_MDB in a single subquery, and that function handles the OR logic.
        Dim sbSQL As New StringBuilder

        sbSQL.Remove(0, sbSQL.Length)
        If strAndOr = "OR" Then
            sbSQL.Append(" AND A.HEADER_ID IN (")
            sbSQL.Append(" SELECT HEADER_ID")
            sbSQL.Append(" FROM " & strTblName)
            sbSQL.Append(" INNER JOIN " & strMastreName)
            sbSQL.Append(" ON " & strTblName & "." & strItemID & " = " & strMastreName & "." & strItemID)
            sbSQL.Append(" WHERE " & clsUtil_CW.GetLikeSQL_MDB(strMastreName & "." & strItemName, strParas, clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, strAndOr) & ")")
        Else
            ' In any other mode, all whitespace, line breaks included, becomes a space,
            ' TrimMultiLine tidies the text, and the text is split on single spaces so that each
            ' word gets its own subquery. In "AND" mode a header must link to every word, so two
            ' names give two IN clauses. In "NOT" mode each clause becomes NOT IN, so a header may
            ' link to none of the words.
            Dim lstPara = Split(clsUtil_CW.TrimMultiLine(Regex.Replace("" + strParas, "\s", " ")), " ")
            Dim strNot As String = ""
            If strAndOr = "NOT" Then strNot = " NOT"
            For Each strPara In lstPara
                sbSQL.Append(" AND A.HEADER_ID" & strNot & " IN (")
                sbSQL.Append(" SELECT HEADER_ID")
                sbSQL.Append(" FROM " & strTblName)
                sbSQL.Append(" INNER JOIN " & strMastreName)
                sbSQL.Append(" ON " & strTblName & "." & strItemID & " = " & strMastreName & "." & strItemID)
                sbSQL.Append(" WHERE " & clsUtil_CW.GetLikeSQL_MDB(strMastreName & "." & strItemName, strPara, clsUtil_CW.AMBIGUOUS_RETRIEVAL.Both, "OR") & ")")
            Next
        End If

        Return sbSQL.ToString

    End Function
#End Region

    ''' <summary>
    ''' Finds claim sentences (ITEM_ID "CLAIM", paragraph 1) that contain every reference word, then
    ''' scores each by how close its word count is to the input word list. It returns the header IDs
    ''' of up to eight of the best documents as table DATA, or a message when nothing qualifies.
    ''' </summary>
    Public Shared Function GetNexClaimSQL(ByVal strKeyWords1 As String _
                                          , strAccept As String) As Object

        Dim objDB As clsDB_MDB_CW = Nothing
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB

        Dim dt As New DataTable
        Dim sbSql As New StringBuilder
        Dim lstInWord1 As New List(Of String)
        Dim lstRefWord1 As New List(Of String)
        Dim dic As New SortedDictionary(Of String, List(Of String))
        Dim lstResult As New List(Of SearchResultData), lstHoldt As New List(Of SearchHoldtData)
        Dim lstInWord2 As New List(Of String), lstRefWord2 As New List(Of String)
        Dim cnt As Integer = 0
        Dim ratio As Double = 0.0
        Dim strDBPath As String = ""
        Dim blnERR As Boolean = False
        Dim strMessage As String = ""

        Try

            ' The database copy for m_strSeries is searched when GetCopyPath returns a path;
            ' otherwise the main term database is searched.
            Dim objCopyDB As New AddInDB_BL_CW.CopyDB
            strDBPath = objCopyDB.GetCopyPath(m_strSeries)
            If strDBPath = "" Then strDBPath = objDBInfo.DBPath

            objDB = clsPatStory_DBCommon_CW.DBConnect(strDBPath, New WordWindow(m_hWndZ), True, False, True)

            If objDB Is Nothing Then Return False

            ' Spaces in strAccept become "|", which turns the space-separated list into a regex
            ' alternation for GetTextWordListY.
            strAccept = Regex.Replace(strAccept, " ", "|")

            Dim objThesaurus As New AddInDB_BL_CW.ThesaurusInfo
            objThesaurus.ReadXml(dic, m_strSeries)

            ' strKeyWords1 is split on commas. Part 0 gives the input words after Conv_Zen, and
            ' part 1 gives the reference words widened with the thesaurus. param(1) is read
            ' unconditionally, so at least one comma is expected.
            Dim param() As String = Regex.Split(strKeyWords1, ",")

            lstInWord1 = subMakeList(param(0), True)

            lstRefWord1 = subMakeList(param(1), True, dic)

            Dim strSearchParameter As String = "CLAIM"

            sbSql.Remove(0, sbSql.Length)
            sbSql.Append(" SELECT ")
            sbSql.Append(" A.HEADER_ID")
            sbSql.Append(",A.DOC_NO")
            sbSql.Append(",A.SRC_FILE")
            sbSql.Append(",B.ID")
            sbSql.Append(",B.ITEM_ID")
            sbSql.Append(",B.PARAGRAPH_NO")
            sbSql.Append(",B.SENTENCE_NO")
            sbSql.Append(",B.EX_SENTENCE")
            sbSql.Append(" FROM T_SPEC_HEADER " & TABLE_SPEC_HEADER_ALIAS)
            sbSql.Append(" INNER JOIN T_SPEC " & TABLE_SPECIFICATION_ALIAS)
            sbSql.Append(" ON " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID = " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID")
            sbSql.Append(" WHERE ")
            sbSql.Append(TABLE_SPECIFICATION_ALIAS & ".ITEM_ID " & clsUtil_CW.ConvSQLChar_WhereEqual(strSearchParameter, False))
            sbSql.Append(" AND " & TABLE_SPECIFICATION_ALIAS & ".PARAGRAPH_NO = 1")

            ' GetLikeSQL_MDB3 combines the reference words, thesaurus additions included, with
            ' "AND" on B.EX_SENTENCE.
            sbSql.Append(" AND " & GetLikeSQL_MDB3(TABLE_SPECIFICATION_ALIAS & ".EX_SENTENCE", lstRefWord1, "AND"))

            sbSql.Append(" ORDER BY")
            sbSql.Append(" " & TABLE_SPECIFICATION_ALIAS & ".ID")

            Dim rs As OleDb.OleDbDataReader = Nothing

            rs = objDB.GetDataReader(sbSql.ToString)

            Try
                If rs Is Nothing Then Return False

                dt.Columns.Add("HEADER_ID", GetType(Integer))

                If rs.HasRows = False Then
                    strMessage = "該当データなし"
                End If

                Do While rs.Read

                    ' Reader ordinals follow the SELECT list: 0 HEADER_ID, 1 DOC_NO, 2 SRC_FILE, 3
                    ' ID, 4 ITEM_ID, 5 PARAGRAPH_NO, 6 SENTENCE_NO, 7 EX_SENTENCE. Reordering the
                    ' SELECT changes what each rs(n) reads.
                    Dim hdid As Integer = CInt(rs(0))

                    Dim pat As String = "" & rs(4)

                    Dim p1 As Integer = CInt(rs(5))
                    Dim p2 As Integer = CInt(rs(6))

                    Dim numb As String = clsUtil_CW.NullToBlank(rs(2))
                    Dim cdl As String = clsUtil_CW.NullToBlank(rs(1))

                    Dim body As String = clsUtil_CW.NullToBlank(rs(7))

                    Dim lstBodyWord As List(Of String) = GetTextWordListY(body, strAccept)

                    ' ratio is the smaller word count divided by the larger, comparing the
                    ' sentence's word list with lstInWord1. For example, 6 input words against 10
                    ' sentence words give 0.6, and 12 against 4 give 0.33. A sentence with no
                    ' words scores 0, and so does an empty input list.
                    ratio = 0

                    Dim l1 As Integer = lstBodyWord.Count
                    Dim l2 As Integer = lstInWord1.Count

                    If l1 <> 0 Then
                        If l2 < l1 Then
                            ratio = l2 / l1
                        Else
                            ratio = l1 / l2
                        End If
                    End If

                    ' cnt counts every claim row read, and the no-match message reports it.
                    cnt += 1

                    ' A ratio above 0.4 makes the row a strong result. Otherwise the row is held
                    ' with its ratio as a whole percent (0.33 becomes 33), but only while fewer
                    ' than 20 strong results exist.
                    If ratio > 0.4 Then
                        Dim r1 As New SearchResultData(hdid, pat, p1, p2, lstInWord1, lstBodyWord, lstInWord2, lstRefWord2, dic)
                        lstResult.Add(r1)
                    Else

                        If lstResult.Count < 20 Then
                            Dim r1 As New SearchHoldtData(hdid, pat, p1, p2, lstInWord1, lstBodyWord, lstInWord2, lstRefWord2, 1, CInt(ratio * 100))
                            lstHoldt.Add(r1)
                        End If

                    End If
                Loop

            Catch ex As Exception
                clsLog_CW.WriteLog("AddInDBMng_BL_CW.GetNexClaimSQL_DB", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
                blnERR = True
            Finally
                ' The reader is closed in Finally. An exception while reading sets blnERR, so the
                ' method returns False after closing the reader, without writing a result.
                rs.Close()
            End Try

            If blnERR Then
                Return False
            End If

            ' A non-empty message here means no rows matched, so ranking is skipped and an empty
            ' DATA table is returned with the message.
            If strMessage = "" Then

                ' Strong results are ranked by Ratio, and each header is added to dt once. The
                ' exit test comes after the add, so with P_MAX 7 the loop stops when the eighth
                ' distinct header is added.
                lstResult = (From r In lstResult Order By r.Ratio Descending).ToList

                Dim P_MAX As Integer = 7
                Dim lstHD As New List(Of Integer)
                For i As Integer = 0 To lstResult.Count - 1
                    Dim n As Integer = lstResult(i).HeaderID
                    If Not lstHD.Contains(n) Then
                        lstHD.Add(n)
                        Dim dr As DataRow = dt.NewRow
                        dr("HEADER_ID") = n
                        dt.Rows.Add(dr)
                    End If
                    If lstHD.Count > P_MAX Then
                        Exit For
                    End If
                Next

                ' With fewer than seven documents, held rows are ranked by HitCunt and converted
                ' to SearchResultData until the found headers plus the converted rows exceed nine.
                ' With three headers already found, seven held rows are converted (3 + 7 = 10).
                ' These are then ranked by Ratio, and their new headers are added under the same
                ' eight-document stop.
                If lstHD.Count < P_MAX Then

                    lstHoldt = (From r In lstHoldt Order By r.HitCunt Descending).ToList


                    lstResult.Clear()

                    For i As Integer = 0 To lstHoldt.Count - 1
                        lstResult.Add(New SearchResultData(lstHoldt(i).HeaderID, lstHoldt(i).ItemID, lstHoldt(i).Paragraph _
                                                          , lstHoldt(i).Sencence, lstHoldt(i).lstInWord1, lstHoldt(i).lstRefWord1 _
                                                         , lstHoldt(i).lstInWord2, lstHoldt(i).lstRefWord2, dic))
                        If lstHD.Count + lstResult.Count > P_MAX + 2 Then
                            Exit For
                        End If
                    Next

                    If lstResult.Count > 0 Then

                        lstResult = (From r In lstResult Order By r.Ratio Descending).ToList

                        For i As Integer = 0 To lstResult.Count - 1
                            Dim n As Integer = lstResult(i).HeaderID
                            If Not lstHD.Contains(n) Then
                                lstHD.Add(n)
                                Dim dr As DataRow = dt.NewRow
                                dr("HEADER_ID") = n
                                dt.Rows.Add(dr)
                            End If
                            If lstHD.Count > P_MAX Then
                                Exit For
                            End If
                        Next

                    Else
                        ' With no held rows either, the message reports no match and includes cnt
                        ' when rows were scanned.
                        If cnt = 0 Then
                            strMessage = "類似件 該当なし"
                        Else
                            strMessage = "類似 " & cnt & " 件検索中 該当なし"
                        End If

                    End If

                End If

            End If

            dt.AcceptChanges()


            Dim objReuslt As New AddInDB_BL_CW.DBResult
            ' DBPath reports the main database path even when the copy was searched. Available is
            ' always True here, and the DATA table is always added, empty or not.
            objReuslt.DBPath = objDBInfo.DBPath

            objReuslt.Message = strMessage
            Dim blnAvailable = True
            objReuslt.Available = blnAvailable
            If blnAvailable Then
                objReuslt.AddTable(dt, "DATA")
            End If
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception

            clsLog_CW.WriteLog("AddInDBMng_BL_CW.GetNexClaimSQL", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

            Return False

        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Scans every T_SPEC row of strTargetItem in ID order and glues rows into sentences. It keeps
    ''' sentences whose distinct reference-word matches reach a threshold and whose word count is
    ''' close to the input words. With a second keyword set, the previous sentence of the same
    ''' document must also pass that set. SearchNext5 expands the hits into up to eight context
    ''' samples, which are saved with NexSample for m_strSeries, and one HEADER_ID row per sample is
    ''' returned.
    ''' </summary>
    Public Shared Function GetNexDispSQL(ByVal strTargetItem As String _
                                          , ByVal strKeyWords1 As String _
                                          , strKeyWords2 As String _
                                          , strAccept As String) As Boolean

        Dim objDB As clsDB_MDB_CW = Nothing
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB

        Dim dt As New DataTable
        Dim sbSql As New StringBuilder
        Dim dic As New SortedDictionary(Of String, List(Of String))
        Dim lstResult As New List(Of SearchResultData), lstHoldt As New List(Of SearchHoldtData)
        Dim lstInWord1 As New List(Of String), lstInWord2 As New List(Of String)
        Dim lstRefWord1 As New List(Of String), lstRefWord2 As New List(Of String)
        Dim lstTemp1 As New List(Of String), lstTemp2 As New List(Of String)
        Dim blnERR As Boolean = False, fem As Boolean
        Dim cnt1 As Integer = 0, cnt2 As Integer = 0
        Dim pdn As Integer = 0
        Dim command As Integer = 0
        Dim cnt As Integer = 0
        Dim ost As Integer = 0
        Dim lstSampleData As New List(Of SampleData)
        Dim strMessage As String = ""

#Region "高速化対応"
        ' Console timing output runs only when blnTimeWatch is True, and it is False here.
        Dim blnTimeWatch = False
        Dim CBasisTime As DateTime
        Dim CBasisTime2 As DateTime = Date.Now
        Dim strStopWatch As String = ""
#End Region

        Dim strDBPath As String = ""

        Try

            Dim objCopyDB As New AddInDB_BL_CW.CopyDB
            strDBPath = objCopyDB.GetCopyPath(m_strSeries)
            ' The copy made by CopyDB for m_strSeries is searched when it exists; otherwise the
            ' main database is searched.
            If strDBPath = "" Then strDBPath = objDBInfo.DBPath

#Region "※１　HCポイント "

            '===================================================================================
            '    Table 選択
            '===================================================================================

            objDB = clsPatStory_DBCommon_CW.DBConnect(strDBPath, New WordWindow(m_hWndZ), True, False, True)

            If objDB Is Nothing Then Return False

            ' Reader ordinals: 0 HEADER_ID, 1 ITEM_ID, 2 PARAGRAPH_NO, 3 SENTENCE_NO, 4
            ' EX_SENTENCE, 5 ID. The per-row state below treats each run of equal HEADER_ID values
            ' in this ID order as one document.
            sbSql.Append(" SELECT ")
            sbSql.Append(" HEADER_ID")
            sbSql.Append(",ITEM_ID")
            sbSql.Append(",PARAGRAPH_NO")
            sbSql.Append(",SENTENCE_NO")
            sbSql.Append(",EX_SENTENCE")
            sbSql.Append(",ID")
            sbSql.Append(" FROM T_SPEC")
            sbSql.Append(" WHERE ")
            sbSql.Append("ITEM_ID " + clsUtil_CW.ConvSQLChar_WhereEqual(strTargetItem, False))
            sbSql.Append(" ORDER BY")
            sbSql.Append(" ID")

            Dim rs As OleDb.OleDbDataReader = Nothing

            rs = objDB.GetDataReader(sbSql.ToString)

            Try
                If rs Is Nothing Then Return False

                ' command marks the stage reached. It is written into the error log text together
                ' with pdn, the ID of the last completed sentence row, to show where a failure
                ' happened.
                command = 1

                ' dt gets three columns, but only HEADER_ID is filled, from the samples at the
                ' end.
                dt.Columns.Add("HEADER_ID", GetType(Integer))
                dt.Columns.Add("PARAGRAPH_NO", GetType(Integer))
                dt.Columns.Add("SENTENCE_NO", GetType(Integer))

                ' When the item has no rows, GoTo leaves the Try, which still runs Finally and
                ' closes the reader. The non-empty message then makes the method skip ranking.
                If rs.HasRows = False Then
                    strMessage = "対象項目データなし"
                    GoTo PROC_A2
                End If

                strAccept = Regex.Replace(strAccept, " ", "|")

                Dim objThesaurus As New AddInDB_BL_CW.ThesaurusInfo
                objThesaurus.ReadXml(dic, m_strSeries)

#Region "キーワード設定"

                ' When a second keyword set is given, the two sets are swapped, so strKeyWords2
                ' drives the sentence scan and strKeyWords1 the check on the preceding sentence.
                ' Each set has the form "input words,reference words".
                If strKeyWords2 = "" Then
                Else
                    Dim temp2 As String = strKeyWords1
                    strKeyWords1 = strKeyWords2
                    strKeyWords2 = temp2
                End If

                Dim param() As String = Regex.Split(strKeyWords1, ",")

                If param.Count > 0 Then

                    lstInWord1 = subMakeList(param(0), True)

                    lstRefWord1 = subMakeList(param(1), True, dic)

                    Dim lstRef1 As List(Of String)
                    lstRef1 = subMakeList(param(1), False)

                    ' cnt1 is the number of distinct reference words a sentence must match. It
                    ' comes from the raw reference-word count n, without thesaurus additions: n/3
                    ' rounded when n is above 5, 3 when n is 5, n - 1 below that, and never less
                    ' than 1. For example, n = 8 gives 3, n = 7 gives 2, n = 4 gives 3 and n = 1
                    ' gives 1. cnt2 below follows the same rule.
                    If lstRef1.Count > 5 Then
                        cnt1 = lstRef1.Count / 3
                    ElseIf lstRef1.Count = 5 Then
                        cnt1 = 3
                    Else
                        cnt1 = lstRef1.Count - 1
                    End If

                    If cnt1 = 0 Then cnt1 = 1
                Else
                    Return False
                End If

                param = Regex.Split(strKeyWords2, ",")

                ' The second set is used only when it has two comma-separated parts. Otherwise its
                ' lists stay empty, cnt2 stays 0, and the primary set alone decides a hit.
                If param.Count > 1 Then

                    lstInWord2 = subMakeList(param(0), True)

                    lstRefWord2 = subMakeList(param(1), True, dic)

                    Dim lstRef2 As List(Of String)
                    lstRef2 = subMakeList(param(1), False)

                    If lstRef2.Count > 5 Then
                        cnt2 = lstRef2.Count / 3
                    ElseIf lstRef2.Count = 5 Then
                        cnt2 = 3
                    Else
                        cnt2 = lstRef2.Count - 1
                    End If
                    If cnt2 = 0 Then cnt2 = 1

                End If


                ' Reference words are ordered longest first before GetWordPattern2 builds str_temp
                ' and str_tmp2, the patterns matched against sentence text.
                lstRefWord1 = (From w In lstRefWord1 Order By w.Length Descending).ToList

                lstRefWord2 = (From w In lstRefWord2 Order By w.Length Descending).ToList

                Dim str_temp As String = GetWordPattern2(lstRefWord1)

                Dim str_tmp2 As String = ""
                If lstRefWord2.Count > 0 Then
                    str_tmp2 = GetWordPattern2(lstRefWord2)
                End If

                ' State carried across rows: pdid is the previous row's HEADER_ID, mval is text
                ' still waiting for its "。", md is the last completed sentence of the current
                ' document, and lst3 is a word list of md kept to avoid computing it again.
                Dim pdid As Integer = -1

                Dim mval As String = "", md As String = ""

                Dim lst3 As List(Of String) = Nothing

                Dim ern As Integer = 0

                Dim ral As Integer = 0

                Dim ratio As Double

                If blnTimeWatch Then

                    CBasisTime = DateTime.Now
                    Dim sb As TimeSpan = CBasisTime - CBasisTime2
                    strStopWatch = " ◆A→ " & sb.Minutes.ToString & "分 " & sb.Seconds.ToString & "秒 : "
                    Console.WriteLine(strStopWatch)

                    CBasisTime2 = DateTime.Now
                End If

                command = 2

                Do While rs.Read

                    Dim hedid As Integer = CInt(rs(0))

                    If pdid <> hedid Then
                        mval = ""
                        md = ""
                        pdid = hedid
                    End If

                    Dim bodytext As String = clsUtil_CW.NullToBlank(rs(4))

                    bodytext = mval + bodytext

                    ' Rows are glued into one sentence. The text of a row without "。" is kept in
                    ' mval and put in front of the next row, until the joined text contains "。" or
                    ' reaches 100000 characters. Empty rows are carried the same way. mval and md
                    ' are cleared whenever the row's HEADER_ID differs from that of the previous
                    ' row.
                    If bodytext.Length = 0 OrElse (bodytext.Length > 0 AndAlso Not Regex.IsMatch(bodytext, "。") AndAlso bodytext.Length < 100000) Then
                        mval = bodytext
                    Else

                        ' Distinct matches of the reference pattern are collected, so a word
                        ' matching three times counts once. With cnt1 = 2, matches of X, Y and X
                        ' count as two and pass.
                        Dim m100 = Regex.Match("" + bodytext, str_temp)

                        Dim lst = New List(Of String)
                        Do While m100.Success
                            If lst.Contains(m100.Value) = False Then
                                lst.Add(m100.Value)
                            End If
                            m100 = m100.NextMatch
                        Loop

                        command = 4

                        If lst.Count >= cnt1 Then
                            Dim lstresu As List(Of String) = New List(Of String)
                            ratio = 0

                            ' Without input words no ratio is computed, so ratio stays 0, lstresu
                            ' stays empty, and the sentence can only be held, with ern 1.
                            If lstInWord1.Count = 0 Then
                                GoTo PROC_C
                            Else
                                lstresu = GetTextWordListY(bodytext, strAccept)

                                Dim l1 As Integer = lstresu.Count
                                Dim l2 As Integer = lstInWord1.Count

                                If l1 <> 0 Then
                                    If l2 < l1 Then
                                        ratio = l2 / l1
                                    Else
                                        ratio = l1 / l2
                                    End If
                                End If
                            End If

PROC_C:

                            ' cnt counts sentences that reached the reference-word threshold, and
                            ' the no-match message reports it.
                            cnt += 1

                            fem = False

                            Dim strAnsw As String = "" & rs(1)    ''   ITEM name
                            Dim val1 As Integer = CInt(rs(2))     ''   PARAGRAPH_NO
                            Dim val2 As Integer = CInt(rs(3))     ''   SENTENCE_NO

                            command = 5

                            ' Codes for held sentences: ern 1 when the ratio is 0.4 or less, and 2
                            ' when the document has no previous sentence. ern 3 means the previous
                            ' sentence matches fewer than cnt2 distinct second-set reference
                            ' words, and ern 4 means its ratio against lstInWord2 is 0.4 or less.
                            ' ral counts the distinct matches, adding the second set's matches
                            ' from code 3 on. Both values go to SearchHoldtData.
                            If ratio > 0.4 Then
                                If lstRefWord2.Count > 0 Then
                                    If pdid = hedid Then
                                        If md.Length > 0 Then
                                            Dim m105 = Regex.Match("" + md, str_tmp2)
                                            Dim lst2 As New List(Of String)
                                            Do While m105.Success
                                                If lst2.Contains(m105.Value) = False Then
                                                    lst2.Add(m105.Value)
                                                End If
                                                m105 = m105.NextMatch
                                            Loop

                                            If lst2.Count >= cnt2 Then
                                                ratio = 0
                                                ' lst3 already holds the previous sentence's word
                                                ' list when that sentence passed the threshold,
                                                ' because lstresu is saved into lst3 after each such
                                                ' sentence. Otherwise lst3 was reset to Nothing and
                                                ' is computed from md here.
                                                If lst3 Is Nothing Then
                                                    lst3 = GetTextWordListY(md, strAccept)
                                                End If

                                                Dim l1 As Integer = lst3.Count
                                                Dim l2 As Integer = lstInWord2.Count

                                                If l1 <> 0 Then
                                                    If l2 < l1 Then
                                                        ratio = l2 / l1
                                                    Else
                                                        ratio = l1 / l2
                                                    End If
                                                End If

                                                ' ost counts preceding-sentence checks that reach
                                                ' the ratio stage, and it appears only in the timing
                                                ' output.
                                                ost += 1

                                                command = 6
                                                If ratio > 0.4 Then
                                                    fem = True
                                                Else
                                                    ern = 4
                                                    ral = lst.Count + lst2.Count
                                                End If
                                            Else
                                                ern = 3
                                                ral = lst.Count + lst2.Count
                                            End If
                                        Else
                                            ern = 2
                                            ral = lst.Count
                                        End If
                                    Else
                                        ern = 2
                                        ral = lst.Count
                                    End If
                                Else
                                    ' Without a second set the primary test alone makes a hit, and
                                    ' the empty lstTemp2 is passed as the second word list.
                                    fem = True
                                    lst3 = lstTemp2
                                End If

                            Else
                                ern = 1
                                ral = lst.Count
                            End If

                            command = 7

                            ' Hits go to lstResult with both word lists. Misses are held only
                            ' while fewer than 20 hits exist. When a second set exists and no word
                            ' list is cached, the previous sentence's word list is computed first.
                            If fem Then

                                Dim r1 As New SearchResultData(hedid, strAnsw, val1, val2 _
                                                              , lstInWord1, lstresu _
                                                              , lstInWord2, lst3, dic)

                                lstResult.Add(r1)

                            Else
                                If lstResult.Count < 20 Then

                                    If lstRefWord2.Count > 0 AndAlso lst3 Is Nothing _
                                        AndAlso md.Count > 0 _
                                        Then
                                        lst3 = GetTextWordListY(md, strAccept)
                                    Else
                                        lst3 = lstTemp2
                                    End If

                                    Dim r1 As New SearchHoldtData(hedid, strAnsw, val1, val2 _
                                                                  , lstInWord1, lstresu _
                                                                  , lstInWord2, lst3, ern, ral)

                                    lstHoldt.Add(r1)
                                End If
                            End If

                            ' A thresholded sentence's word list becomes lst3 for the next row's
                            ' check. A sentence below the threshold sets lst3 to Nothing, so the
                            ' next check computes it again from md.
                            lst3 = lstresu

                        Else
                            lst3 = Nothing
                        End If

                        ' These steps run for every completed sentence, whether or not it passed
                        ' the threshold. md becomes this sentence for the next row's check, pdn
                        ' records the row ID for error logs, and the carried text is cleared.
                        md = bodytext

                        pdid = hedid
                        pdn = CInt(rs(5))
                        mval = ""
                    End If
                Loop

#End Region

            Catch ex As Exception
                clsLog_CW.WriteLog("▲AddInDBMng_BL_CW.GetNexDispSQL_DB(ID:" & pdn & "_" & command & ")" _
                                   , clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
                blnERR = True
            Finally
                rs.Close()
            End Try

PROC_A2:

            If blnTimeWatch Then

                CBasisTime = DateTime.Now
                Dim sb As TimeSpan = CBasisTime - CBasisTime2
                strStopWatch = " ◆B→ " + sb.Minutes.ToString + "分 " + sb.Seconds.ToString + "秒 : " _
                             + cnt.ToString + ":"
                strStopWatch += ost.ToString + "(" + lstResult.Count.ToString
                Console.WriteLine(strStopWatch)
                CBasisTime2 = DateTime.Now

            End If

#End Region

#Region "※２　最終処理"

            If blnERR Then
                Return False
            End If

            command = 20

            If strMessage = "" Then

                ' Hits are ranked by Ratio + Ratio2. SearchNext5 then turns them into samples,
                ' appending to lstSampleData, until max (8) is reached.
                lstResult = (From r In lstResult Order By r.Ratio + r.Ratio2 Descending).ToList

                Dim max As Integer = 8

                SearchNext5(lstResult, objDB, dt, lstSampleData, max)

                command = 21

                ' With fewer than eight samples, held rows ranked by HitCunt and then Level are
                ' converted until samples plus converted rows exceed 28. SearchNext5 appends to
                ' the same list, so the stop at eight counts samples from both passes.
                If lstSampleData.Count < max Then

                    lstHoldt = (From r In lstHoldt Order By r.HitCunt Descending, r.Level Descending).ToList()

                    lstResult.Clear()
                    command = 22

                    For i As Integer = 0 To lstHoldt.Count - 1
                        lstResult.Add(New SearchResultData(lstHoldt(i).HeaderID, lstHoldt(i).ItemID, lstHoldt(i).Paragraph _
                                                          , lstHoldt(i).Sencence, lstHoldt(i).lstInWord1, lstHoldt(i).lstRefWord1 _
                                                         , lstHoldt(i).lstInWord2, lstHoldt(i).lstRefWord2, dic))
                        If lstSampleData.Count + lstResult.Count > max + 20 Then
                            Exit For
                        End If
                    Next

                    If lstResult.Count > 0 Then

                        lstResult = (From r In lstResult Order By r.Ratio + r.Ratio2 Descending).ToList

                        command = 23
                        SearchNext5(lstResult, objDB, dt, lstSampleData, max)

                    End If


                End If

                ' Samples are saved with NexSample for m_strSeries, and each sample adds one
                ' HEADER_ID row, so a document with several samples appears several times in DATA.
                If lstSampleData.Count > 0 Then

                    command = 24
                    Dim nx As New NexSample
                    nx.SaveXml(lstSampleData, m_strSeries)

                    For i As Integer = 0 To lstSampleData.Count - 1
                        Dim dr2 As DataRow = dt.NewRow
                        dr2("HEADER_ID") = lstSampleData(i).m_intHeader_ID
                        dt.Rows.Add(dr2)
                    Next

                Else
                    If cnt = 0 Then
                        strMessage = "類似件 該当なし"
                    Else
                        strMessage = "類似 " & cnt & " 件検索中 該当なし"
                    End If

                End If

            End If

            dt.AcceptChanges()

            command = 25
            Dim objReuslt As New AddInDB_BL_CW.DBResult
            ' As in GetNexClaimSQL, the main database path is reported, and Available is always
            ' True.
            objReuslt.DBPath = objDBInfo.DBPath
            Dim blnAvailable = True
            objReuslt.Message = strMessage
            objReuslt.Available = blnAvailable
            If blnAvailable Then
                objReuslt.AddTable(dt, "DATA")
            End If
            objReuslt.SaveXml(m_strResultXML)

            If blnTimeWatch Then

                CBasisTime = DateTime.Now
                Dim sb As TimeSpan = CBasisTime - CBasisTime2
                strStopWatch = " ◆C→ " + sb.Minutes.ToString + "分 " + sb.Seconds.ToString + "秒 : "
                Console.WriteLine(strStopWatch)
            End If

#End Region

            Return True

        Catch ex As Exception

            clsLog_CW.WriteLog("■AddInDBMng_BL_CW.GetNexDispSQL(ID:" & pdn & "_" & command & ")" _
                               , clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False

        Finally
            If Not objDB Is Nothing Then
                objDB.DBDisConnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Splits a keyword string on single spaces, so repeated spaces produce empty entries. With
    ''' blnFlg, each word goes through Conv_Zen. With a thesaurus, each word found as a key appends
    ''' its related words with one trailing "ー" removed, unless that form is already in the original
    ''' list. Two keys sharing a related word therefore add it twice. Example: key A mapped to {Bー,
    ''' A} turns [A] into [A, B]. When blnFlg is True, keys must match the converted form.
    ''' </summary>
    Public Shared Function subMakeList(ByVal strKeyWordALL As String, ByVal blnFlg As Boolean _
                             , Optional sdicThesaurus As SortedDictionary(Of String, List(Of String)) = Nothing) As List(Of String)

        Dim KeyWordALL As List(Of String) = Regex.Split(strKeyWordALL, " ").ToList

        If blnFlg = True Then
            For x As Integer = 0 To KeyWordALL.Count - 1 Step 1
                KeyWordALL(x) = clsNexData2_CWn.Conv_Zen(KeyWordALL(x))
            Next
        End If

        If Not sdicThesaurus Is Nothing Then

            Dim lst As New List(Of String)

            For Each w In KeyWordALL


                If sdicThesaurus.ContainsKey(w) Then
                    Dim rn2 As List(Of String) = sdicThesaurus(w)

                    Dim cw As String = ""
                    For Each ww In rn2
                        ww = Regex.Replace("" + ww, "(ー$)", "")
                        If KeyWordALL.Contains(ww) = False Then lst.Add(ww)
                    Next

                End If

            Next

            KeyWordALL.AddRange(lst)

        End If

        Return KeyWordALL

    End Function
#End Region

    ''' <summary>
    ''' For each hit, reads the rows of the same document and item in ID order, finds the hit row,
    ''' and builds a sample of five pieces: the previous sentence, the hit row's text and the next
    ''' three sentences. Each sentence is gathered by appending rows until the text contains "。". A
    ''' sample whose joined following sentences equal an existing sample's m_strAll is skipped. The
    ''' loop stops once lstSampleData, shared with the caller, reaches intMaxC.
    ''' </summary>
    Public Shared Sub SearchNext5(lstTarget As List(Of SearchResultData), objDB As clsDB_MDB_CW, dt As DataTable _
                                 , lstSampleData As List(Of SampleData), intMaxC As Integer)

        Dim sbSql As New StringBuilder
        Dim lstHD As New List(Of String), cnt1 As Integer
        Dim mat As String

        For Each rt In lstTarget
            With rt
                ' When the condition from ConvSQLNum_WhereEqual contains " = ", it becomes " >= "
                ' and gains an upper bound, so paragraph 5 reads paragraphs 4 to 15. A condition
                ' without " = " is used unchanged.
                mat = clsUtil_CW.ConvSQLNum_WhereEqual(.Paragraph - 1, False)
                If Regex.IsMatch("" & mat, " = ") Then
                    mat = Replace(mat, " = ", " >= ")
                    mat += " AND   PARAGRAPH_NO <= " + (.Paragraph + 10).ToString
                End If
            End With
            sbSql.Remove(0, sbSql.Length)
            sbSql.Append(" SELECT ")
            sbSql.Append(" A.HEADER_ID")
            sbSql.Append(",A.DOC_NO")
            sbSql.Append(",A.SRC_FILE")
            sbSql.Append(",B.PARAGRAPH_NO")
            sbSql.Append(",B.SENTENCE_NO")
            sbSql.Append(",B.EX_SENTENCE")
            sbSql.Append(",B.ID")
            sbSql.Append(" FROM T_SPEC_HEADER " & TABLE_SPEC_HEADER_ALIAS)
            sbSql.Append(" INNER JOIN T_SPEC " & TABLE_SPECIFICATION_ALIAS)
            sbSql.Append(" ON " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID" & "= " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID")
            sbSql.Append(" WHERE " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID" & clsUtil_CW.ConvSQLNum_WhereEqual(rt.HeaderID, False))
            ' The item ID is written as a double-quoted literal with embedded quotes doubled, a
            ' string form that Access SQL accepts.
            sbSql.Append(" AND " & TABLE_SPECIFICATION_ALIAS & ".ITEM_ID " & " = """ & Replace("" & rt.ItemID, """", """""") & """")
            sbSql.Append(" AND " & TABLE_SPECIFICATION_ALIAS & ".PARAGRAPH_NO" & mat)
            sbSql.Append(" ORDER BY")
            sbSql.Append(" " & TABLE_SPECIFICATION_ALIAS & ".ID")

            Dim pdn As Integer = 0
            Dim flg As Integer = 0
            Dim cnt As Integer = 0

            Dim psent As String = ""
            Dim astr As String = ""

            Dim dtM As DataTable = objDB.GetDataTable(sbSql.ToString)

            Dim hedid As Integer = rt.HeaderID

            ''---------------------------------------------------------
            For i = 0 To dtM.Rows.Count - 1

                Dim dr = dtM.Rows(i)

                ' The hit row's own text becomes psent. Rows after it are appended until the text
                ' contains "。", which gives the next sentence, and flg marks the row after it so
                ' the following two sentences continue from there. If no later row yields text,
                ' astr stays empty and no sample is made.
                If dr("PARAGRAPH_NO") = rt.Paragraph AndAlso dr("SENTENCE_NO") = rt.Sencence Then
                    psent = clsUtil_CW.NullToBlank(dr("EX_SENTENCE"))
                    pdn = i
                    For x As Integer = i + 1 To dtM.Rows.Count - 1
                        dr = dtM.Rows(x)
                        astr &= dr("EX_SENTENCE")
                        If astr.Length > 0 Then
                            If Regex.IsMatch(astr, "。") Then
                                flg = x + 1
                                Exit For
                            End If
                        End If
                    Next
                    Exit For
                End If
            Next

            If astr <> "" Then
                Dim freme1 As String = astr

                Dim lst As New List(Of String)

                cnt = 0

                lst.Add(psent)
                lst.Add(astr)
                astr = ""
                For x As Integer = flg To dtM.Rows.Count - 1
                    Dim dr = dtM.Rows(x)
                    astr &= dr("EX_SENTENCE")
                    If astr.Length > 0 Then
                        If Regex.IsMatch(astr, "。") Then
                            flg = x + 1
                            Exit For
                        End If
                    End If
                Next
                freme1 += astr

                lst.Add(astr)

                astr = ""
                For x As Integer = flg To dtM.Rows.Count - 1
                    Dim dr = dtM.Rows(x)
                    astr &= dr("EX_SENTENCE")
                    If astr.Length > 0 Then
                        If Regex.IsMatch(astr, "。") Then
                            flg = x + 1
                            Exit For
                        End If
                    End If
                Next

                freme1 += astr

                lst.Add(astr)

                Dim fg As Boolean = False

                For x As Integer = 0 To lstSampleData.Count - 1
                    If freme1 = lstSampleData(x).m_strAll Then
                        fg = True
                        Exit For
                    End If
                Next

                If fg = False Then
                    Dim pt = ""
                    Dim snt2 As SampleData
                    If rt.Sencence = 1 Then
                        If pdn = 0 Then
                            lst.Insert(0, "")
                        Else
                            ' The previous sentence is built backward from the row before the hit,
                            ' prepending rows until the row before the current one contains "。" or
                            ' the first row is reached. When the hit is the first row, both
                            ' branches insert an empty string.
                            For x As Integer = pdn - 1 To 0 Step -1
                                Dim dr = dtM.Rows(x)
                                pt = dr("EX_SENTENCE") & pt
                                If x = 0 Then
                                    Exit For
                                Else
                                    If Regex.IsMatch(dtM.Rows(x - 1)("EX_SENTENCE"), "。") Then
                                        Exit For
                                    End If
                                End If
                            Next

                            lst.Insert(0, pt)
                        End If
                    Else

                        For x As Integer = pdn - 1 To 0 Step -1
                            Dim dr = dtM.Rows(x)
                            pt = dr("EX_SENTENCE") & pt
                            If x = 0 Then
                                Exit For
                            Else
                                If Regex.IsMatch(dtM.Rows(x - 1)("EX_SENTENCE"), "。") Then
                                    Exit For
                                End If
                            End If
                        Next

                        lst.Insert(0, pt)

                    End If

                    cnt = 1

                    ' The sample label is the first row's DOC_NO, or its SRC_FILE when DOC_NO is
                    ' blank.
                    Dim cdl As String = clsUtil_CW.NullToBlank(dtM.Rows(0)("DOC_NO"))

                    If cdl = "" Then
                        cdl = clsUtil_CW.NullToBlank(dtM.Rows(0)("SRC_FILE"))
                    End If

                    snt2 = New SampleData(lst, freme1, cnt, hedid, cdl)

                    lstSampleData.Add(snt2)

                    If lstHD.Contains(hedid) = False Then
                        lstHD.Add(hedid)
                    End If

                End If

            End If

            dtM.Clear()

            ' The count includes samples added by earlier calls that used the same list.
            If lstSampleData.Count >= intMaxC Then
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds samples with the same query and sentence gathering as SearchNext5, but into its own
    ''' list, stopping at 8. It then saves them itself with NexSample for m_strSeries and adds one
    ''' dt row for each distinct header collected in lstHD.
    ''' </summary>
    Public Shared Sub SearchNext4(lstTarget As List(Of SearchResultData), objDB As clsDB_MDB_CW, dt As DataTable)

        Dim sbSql As New StringBuilder
        Dim lstHD As New List(Of String), cnt1 As Integer
        Dim mat As String

        Dim lstSampleData As New List(Of SampleData)

        For Each rt In lstTarget
            With rt
                mat = clsUtil_CW.ConvSQLNum_WhereEqual(.Paragraph - 1, False)
                If Regex.IsMatch("" & mat, " = ") Then
                    mat = Replace(mat, " = ", " >= ")
                    mat += " AND   PARAGRAPH_NO <= " + (.Paragraph + 10).ToString
                End If
            End With
            sbSql.Remove(0, sbSql.Length)
            sbSql.Append(" SELECT ")
            sbSql.Append(" A.HEADER_ID")
            sbSql.Append(",A.DOC_NO")
            sbSql.Append(",A.SRC_FILE")
            sbSql.Append(",B.PARAGRAPH_NO")
            sbSql.Append(",B.SENTENCE_NO")
            sbSql.Append(",B.EX_SENTENCE")
            sbSql.Append(",B.ID")
            sbSql.Append(" FROM T_SPEC_HEADER " & TABLE_SPEC_HEADER_ALIAS)
            sbSql.Append(" INNER JOIN T_SPEC " & TABLE_SPECIFICATION_ALIAS)
            sbSql.Append(" ON " & TABLE_SPEC_HEADER_ALIAS & ".HEADER_ID" & "= " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID")
            sbSql.Append(" WHERE " & TABLE_SPECIFICATION_ALIAS & ".HEADER_ID" & clsUtil_CW.ConvSQLNum_WhereEqual(rt.HeaderID, False))
            sbSql.Append(" AND " & TABLE_SPECIFICATION_ALIAS & ".ITEM_ID " & " = """ & Replace("" & rt.ItemID, """", """""") & """")
            sbSql.Append(" AND " & TABLE_SPECIFICATION_ALIAS & ".PARAGRAPH_NO" & mat)
            sbSql.Append(" ORDER BY")
            sbSql.Append(" " & TABLE_SPECIFICATION_ALIAS & ".ID")

            Dim psent As String = ""
            Dim pdn As Integer = 0
            Dim flg As Integer = 0
            Dim cnt As Integer = 0

            Dim astr As String = ""

            Dim dtM As DataTable = objDB.GetDataTable(sbSql.ToString)

            Dim hedid As Integer = rt.HeaderID

            ''---------------------------------------------------------
            For i = 0 To dtM.Rows.Count - 1

                Dim dr = dtM.Rows(i)

                If dr("PARAGRAPH_NO") = rt.Paragraph AndAlso dr("SENTENCE_NO") = rt.Sencence Then
                    psent = clsUtil_CW.NullToBlank(dr("EX_SENTENCE"))
                    pdn = i

                    For x As Integer = i + 1 To dtM.Rows.Count - 1
                        dr = dtM.Rows(x)
                        astr &= dr("EX_SENTENCE")
                        If astr.Length > 0 Then
                            If Regex.IsMatch(astr, "。") Then
                                flg = x + 1
                                Exit For
                            End If
                        End If
                    Next
                End If

            Next

            If astr <> "" Then
                Dim freme1 As String = astr

                Dim lst As New List(Of String)

                cnt = 0

                lst.Add(psent)
                lst.Add(astr)
                astr = ""
                For x As Integer = flg To dtM.Rows.Count - 1
                    Dim dr = dtM.Rows(x)
                    astr &= dr("EX_SENTENCE")
                    If astr.Length > 0 Then
                        If Regex.IsMatch(astr, "。") Then
                            flg = x + 1
                            Exit For
                        End If
                    End If
                Next
                freme1 += astr

                lst.Add(astr)

                astr = ""
                For x As Integer = flg To dtM.Rows.Count - 1
                    Dim dr = dtM.Rows(x)
                    astr &= dr("EX_SENTENCE")
                    If astr.Length > 0 Then
                        If Regex.IsMatch(astr, "。") Then
                            flg = x + 1
                            Exit For
                        End If
                    End If
                Next

                freme1 += astr

                lst.Add(astr)

                Dim fg As Boolean = False

                For x As Integer = 0 To lstSampleData.Count - 1
                    If freme1 = lstSampleData(x).m_strAll Then
                        fg = True
                        Exit For
                    End If
                Next

                If fg = False Then
                    Dim pt = ""
                    Dim snt2 As SampleData
                    If rt.Sencence = 1 Then
                        If pdn = 0 Then
                            lst.Insert(0, "")
                        Else
                            For x As Integer = pdn - 1 To 0 Step -1
                                Dim dr = dtM.Rows(x)
                                pt = dr("EX_SENTENCE") & pt
                                If x = 0 Then
                                    Exit For
                                Else
                                    If Regex.IsMatch(dtM.Rows(x - 1)("EX_SENTENCE"), "。") Then
                                        Exit For
                                    End If
                                End If
                            Next

                            lst.Insert(0, pt)
                        End If
                    Else

                        For x As Integer = pdn - 1 To 0 Step -1
                            Dim dr = dtM.Rows(x)
                            pt = dr("EX_SENTENCE") & pt
                            If x = 0 Then
                                Exit For
                            Else
                                If Regex.IsMatch(dtM.Rows(x - 1)("EX_SENTENCE"), "。") Then
                                    Exit For
                                End If
                            End If
                        Next

                        lst.Insert(0, pt)

                    End If

                    cnt = 1

                    Dim cdl As String = clsUtil_CW.NullToBlank(dtM.Rows(0)("DOC_NO"))

                    If cdl = "" Then
                        cdl = clsUtil_CW.NullToBlank(dtM.Rows(0)("SRC_FILE"))
                    End If

                    snt2 = New SampleData(lst, freme1, cnt, hedid, cdl)

                    lstSampleData.Add(snt2)

                    If lstHD.Contains(hedid) = False Then
                        lstHD.Add(hedid)
                    End If

                End If

            End If

            dtM.Clear()

            If lstSampleData.Count >= 8 Then
                Exit For
            End If

        Next

        If lstSampleData.Count > 0 Then

            Dim nx As New NexSample
            nx.SaveXml(lstSampleData, m_strSeries)

            For i As Integer = 0 To lstHD.Count - 1
                Dim dr2 As DataRow = dt.NewRow
                dr2("HEADER_ID") = lstHD(i)
                dt.Rows.Add(dr2)
            Next

        End If

    End Sub

#End Region

#Region "---- 2022-09-02 add ----"
    ''AI学習json作成用 DBCopy
    ''-------------------------------------
    Public Shared Function CopyDB()

        ' Clones the main term database for m_strSeries with MakeDBClone and reports the copy's
        ' path from GetCopyPath. GetNexClaimSQL and GetNexDispSQL search that copy whenever
        ' GetCopyPath returns a path. An empty main path or a failed clone returns False without
        ' writing a result. The function declares no return type, so its Boolean comes back as
        ' Object.
        Try

            Dim result As Boolean = False
            Dim objDB As clsDB_MDB_CW = Nothing
            Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB
            Dim strDBPath As String = objDBInfo.DBPath
            Dim strCopyDBPath As String = ""
            If strDBPath.Length > 0 Then
                Dim objCopyDB As New AddInDB_BL_CW.CopyDB
                result = objCopyDB.MakeDBClone(strDBPath, m_strSeries)
                strCopyDBPath = objCopyDB.GetCopyPath(m_strSeries)
            End If
            If result Then
                Dim objReuslt As New AddInDB_BL_CW.DBResult
                objReuslt.DBPath = strCopyDBPath
                objReuslt.Available = result
                objReuslt.SaveXml(m_strResultXML)
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            clsLog_CW.WriteLog("AddInDBMng_BL_CW.CopyDB", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
            Return False
        End Try

    End Function

#End Region

#Region "000000000000000000000000000000000000 Thesaurus Jump "

    ''' <summary>
    ''' Thesaurus Jumping (MODE==>GET / ADD / EDT /DEL)
    ''' </summary>
    ''' <param name="thsModo"></param>
    ''' <param name="strKeyWords1"></param>
    ''' <param name="strKeyWords2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ThesaurusJump(ByVal thsModo As AddInDB_BL_CW.THS_MODE _
                                         , ByVal strKeyWords1 As String _
                                         , ByVal strKeyWords2 As String) As Object

        ' Runs one thesaurus action, chosen by thsModo, against the main term database and reports
        ' OK or CANCEL through the result Message. strDBPath starts empty, so it always becomes
        ' DRALARATermDB.DBPath.
        Dim objDBInfo As New clsPatStory_DBCommon_CW.DRALARATermDB
        Dim strDBPath As String = ""
        Dim dt As New DataTable
        Dim lstWord As New List(Of String)
        Dim message As String = ""
        Try

            If strDBPath = "" Then strDBPath = objDBInfo.DBPath

            Dim dic As New SortedDictionary(Of String, List(Of String))

            Select Case thsModo

                ' _Get loads the thesaurus from the database and writes it with
                ' ThesaurusInfo.SaveXml for m_strSeries. The search methods read through the same
                ' class, with ReadXml, for the same m_strSeries.
                Case AddInDB_BL_CW.THS_MODE._Get
                    dic = GetThesauruWord(strDBPath)

                    Dim objThesaurus As New AddInDB_BL_CW.ThesaurusInfo
                    objThesaurus.SaveXml(dic, m_strSeries)

                    message = "OK"

                ' _Save has an empty case, so nothing happens, the message stays empty, and the
                ' DATA table gets no MSG column.
                Case AddInDB_BL_CW.THS_MODE._Save
                Case AddInDB_BL_CW.THS_MODE._Set

                    Dim rval As Integer = 0

                    ' _Set treats strKeyWords1 as comma-separated groups, and each group's
                    ' space-separated words, after Conv_Zen, are saved as one entry with
                    ' SetThesaurus. rval ORs in 1 for any failure, so one failed group out of
                    ' three yields CANCEL even though the other two were saved.
                    lstWord = Regex.Split(strKeyWords1, ",").ToList

                    For i As Integer = 0 To lstWord.Count - 1

                        Dim lst As List(Of String) = subMakeList(lstWord(i), True)

                        If dlgSetThesaurus_CWn.SetThesaurus(lst, strDBPath) = True Then
                            rval = rval Or 0
                        Else
                            rval = rval Or 1
                        End If

                    Next

                    If rval = 0 Then
                        message = "OK"
                    Else
                        message = "CANCEL"
                    End If

                Case AddInDB_BL_CW.THS_MODE._Edit

                    ' _Edit opens the dialog for strKeyWords1 with the converted words of
                    ' strKeyWords2. The dialog is shown only when it reports Available; otherwise
                    ' the answer is CANCEL.
                    lstWord = subMakeList(strKeyWords2, True)

                    Using myDlg As New dlgSetThesaurus_CWn(strKeyWords1, lstWord, strDBPath)

                        If myDlg.Available AndAlso myDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            message = "OK"
                        Else
                            message = "CANCEL"
                        End If

                    End Using

                Case AddInDB_BL_CW.THS_MODE._Del

                    ' _Del passes the words on without Conv_Zen.
                    lstWord = subMakeList(strKeyWords1, False)

                    If dlgSetThesaurus_CWn.DelThesaurus(lstWord, strDBPath) Then
                        message = "OK"
                    Else
                        message = "CANCEL"
                    End If

                Case AddInDB_BL_CW.THS_MODE._Copy

                    Dim oldFile As String = ""
                    Using dlg As New dlgThesaurusDBCopy_CWn
                        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            oldFile = dlg.oldFileName
                        End If
                    End Using

                    ' _Copy answers CANCEL when no file was chosen, when the chosen file is the
                    ' current database, or when the file holds no entries. Otherwise it copies
                    ' every entry and reports OK whatever each SetThesaurus returns.
                    If oldFile = "" Then
                        message = "CANCEL"
                    Else
                        If oldFile = strDBPath Then
                            message = "CANCEL"
                        Else
                            Dim lst = GetThesauruList(oldFile)
                            If lst.Count = 0 Then
                                message = "CANCEL"
                            Else
                                For i = 0 To lst.Count - 1
                                    dlgSetThesaurus_CWn.SetThesaurus(lst(i), strDBPath)
                                Next
                                message = "OK"
                            End If

                        End If
                    End If


            End Select

            ' The DATA table carries an MSG column but no rows, and the text itself travels in
            ' Message.
            If message.Length > 0 Then
                dt.Columns.Add("MSG", GetType(String))
            End If

            Dim objReuslt As New AddInDB_BL_CW.DBResult
            objReuslt.DBPath = objDBInfo.DBPath
            Dim blnAvailable = True
            objReuslt.Message = message
            objReuslt.Available = blnAvailable
            If blnAvailable Then
                objReuslt.AddTable(dt, "DATA")
            End If
            objReuslt.SaveXml(m_strResultXML)

            Return True

        Catch ex As Exception

            clsLog_CW.WriteLog("AddInDBMng_BL_CW.ThesaurusJump", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)

            Return False

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Wraps a raw window handle as IWin32Window so that WinForms dialogs can take the host window
    ''' as their owner.
    ''' </summary>
    Public Class WordWindow
        Implements System.Windows.Forms.IWin32Window

        Private m_hWnd As IntPtr
        Public Sub New(ByVal hWnd As IntPtr)
            m_hWnd = hWnd
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return m_hWnd
            End Get
        End Property
    End Class

    ''' <summary>
    ''' 画像種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum IMAGE_TYPE
        ''' <summary>
        ''' Values follow declaration order from 0, so Figure is 0, the value GetSpecDataTable
        ''' compares IMG_TYPE with. Reordering the members changes which stored images match.
        ''' </summary>
        Figure
        Table
        Chem
        Math
        Unknown
    End Enum

End Class

''' <summary>
''' Carries requests and results between two sides of a database add-in as XML files written and
''' read through DataSet. A caller fills a ParaInfo with a request type, fixed fields, free-form
''' key/value parameters, extra tables and an ordered list of SQL statements, then calls SaveXml;
''' the receiving side rebuilds it with the file-path constructor. DBResult uses the same round trip
''' in the other direction, with an INFO row holding availability, database path and message plus
''' any data tables. CopyDB copies a database file into the per-user application folder from
''' clsUtil_CW.GetAppUserPath, and ThesaurusInfo saves and reads a keyword-to-terms map as XML in
''' that same folder.
''' </summary>
Public Class AddInDB_BL_CW

    ''' <summary>
    ''' Values are numbered from 0 and travel as integers in the REQ_TYPE column, so inserting or
    ''' reordering members shifts what files already written by the other side mean.
    ''' </summary>
    Public Enum REQ_TYPE
        AvailableDB = 0
        SetUpDB
        SelectSQL
        ExecuteSQL
        GetSpecData

        ImportDocData

        SelectSQL_Excel
        ExcelSchema

        SelectSQL_NexC
        SelectSQL_NexD
        MakeDBClone
        ThesaurusAction
    End Enum

    Public Enum THS_MODE
        _Get = 0
        _Save
        _Set
        _Edit
        _Del
        _Copy
    End Enum

    ''' <summary>
    ''' The private keys name the fixed columns of the REQ_PARA row; every other column in that row
    ''' is treated as a free-form parameter keyed by one of the public names below.
    ''' </summary>
    Private Const PARA_DATASET_NAME As String = "PARAMS"
    Private Const PARA_TABLE_NAME As String = "REQ_PARA"
    Private Const PARA_KEY_OWNER_HANDLE As String = "OWNER_HANDLE"
    Private Const PARA_KEY_SERIES As String = "SERIES"
    Private Const PARA_KEY_REQ_TYPE As String = "REQ_TYPE"
    Private Const PARA_KEY_RESULT_PATH As String = "RESULT_PATH"

    Public Const PARA_KEY_SQL As String = "SQL"
    Public Const PARA_KEY_TARGET_ITEM_ID As String = "TARGET_ITEM_ID"
    Public Const PARA_KEY_SEARCH_KEYWORDS As String = "SEARCH_KEYWORDS"
    Public Const PARA_KEY_AND_OR As String = "AND_OR"
    Public Const PARA_KEY_SEARCH_PATENT_NAME As String = "SEARCH_PATENT_NAME"
    Public Const PARA_KEY_SEARCH_SEIRI_NO As String = "SEARCH_SEIRI_NO"
    Public Const PARA_KEY_SEARCH_IPC As String = "SEARCH_IPC"
    Public Const PARA_KEY_SEARCH_APPLICANT As String = "SEARCH_APPLICANT"
    Public Const PARA_KEY_SEARCH_INVENTOR As String = "SEARCH_INVENTOR"
    Public Const PARA_KEY_SEARCH_APP_DATE_FROM As String = "SEARCH_APP_DATE_FROM"
    Public Const PARA_KEY_SEARCH_APP_DATE_TO As String = "SEARCH_APP_DATE_TO"
    Public Const PARA_KEY_SEARCH_FILE_TIME_STAMP_FROM As String = "SEARCH_FILE_TIME_STAMP_FROM"
    Public Const PARA_KEY_SEARCH_FILE_TIME_STAMP_TO As String = "SEARCH_FILE_TIME_STAMP_TO"
    Public Const PARA_KEY_AND_OR_PATENT_NAME As String = "AND_OR_PATENT_NAME"
    Public Const PARA_KEY_AND_OR_SEIRI_NO As String = "AND_OR_SEIRI_NO"
    Public Const PARA_KEY_AND_OR_IPC As String = "AND_OR_IPC"
    Public Const PARA_KEY_AND_OR_APPLICANT As String = "AND_OR_APPLICANT"
    Public Const PARA_KEY_AND_OR_INVENTOR As String = "AND_OR_INVENTOR"
    Public Const PARA_KEY_ALL_ITEM_SQL As String = "ALL_ITEM_SQL"
    Public Const PARA_KEY_REQ_IMAGE As String = "REQ_IMAGE"
    Public Const PARA_KEY_CHECK_LIMIT As String = "CHECK_LIMIT"
    Public Const PARA_KEY_EXCEL_FILE As String = "EXCEL_FILE"
    Public Const PARA_KEY_NEX_KEYWORDLIST1 As String = "NEX_KEYWORDS1"
    Public Const PARA_KEY_NEX_KEYWORDLIST2 As String = "NEX_KEYWORDS2"
    Public Const PARA_KEY_NEX_ACCEPTLIST As String = "NEX_ACCEPTLIST"
    Public Const PARA_KEY_NEX_DBPATH As String = "NEX_DBPATH"
    Public Const PARA_KEY_NEX_THS_MODE As String = "NEX_THS_MODE"

    Public Const IMPORT_DOC_TABLE_NAME As String = "IMPORT_DOC"
    Public Const IMPORT_DOC_KEY_ORG_FILE As String = "ORG_FILE"
    Public Const IMPORT_DOC_KEY_CONV_FILE As String = "CONV_FILE"

    Public Const SEARCH_PARA_TABLE_NAME As String = "SEARCH_PARA"
    Public Const SEARCH_PARA_KEY_ITEM As String = "PARA_ITEM"
    Public Const SEARCH_PARA_KEY_TEXT As String = "PARA_TEXT"
    Public Const SEARCH_PARA_KEY_AND_OR_TYPE As String = "AND_OR_TYPE"

    ''' <summary>
    ''' Built either empty, for a caller to fill and save, or from a saved file; the XML file is the
    ''' only channel between the two sides.
    ''' </summary>
    Public Class ParaInfo
        Public Property Series As String = ""
        Public Property OwnerHandle As IntPtr = IntPtr.Zero
        Public Property Type As REQ_TYPE = REQ_TYPE.SelectSQL
        Public Property ResultPath As String = ""

        ''' <summary>
        ''' Holds every REQ_PARA column that is not one of the four fixed fields; each key becomes a
        ''' string column when saved.
        ''' </summary>
        Private m_dicPara As Dictionary(Of String, String)
        Public ReadOnly Property ParaDic As Dictionary(Of String, String)
            Get
                Return m_dicPara
            End Get
        End Property
        ''' <summary>
        ''' Holds extra tables added through AddTable and, after SaveXml, the rebuilt REQ_PARA and
        ''' EXECUTE_SQL tables, so everything is written in one WriteXml call.
        ''' </summary>
        Private m_ds As DataSet
        Private m_lstTransactSQL As New List(Of TransactSQLInfo)
        Public ReadOnly Property TransactSQLList As List(Of TransactSQLInfo)
            Get
                Return m_lstTransactSQL
            End Get
        End Property

        Public Sub New()
            m_dicPara = New Dictionary(Of String, String)
            m_ds = New DataSet
            m_ds.DataSetName = PARA_DATASET_NAME
        End Sub

        ''' <summary>
        ''' Reads a file written by SaveXml; the schema is read too, so columns keep the types
        ''' SaveXml gave them.
        ''' </summary>
        Public Sub New(strXMLFile As String)
            Dim strSeries As String = ""
            Dim hWnd As IntPtr = IntPtr.Zero
            Dim typ As REQ_TYPE = REQ_TYPE.SelectSQL
            Dim strResultPath As String = ""

            Dim dicPara As New Dictionary(Of String, String)
            Try
                m_ds = New DataSet
                m_ds.ReadXml(strXMLFile, XmlReadMode.ReadSchema)

                Dim dt As DataTable = m_ds.Tables(PARA_TABLE_NAME)
                ' With no parameter row the constructor ends here and the four fixed properties
                ' keep their defaults (SelectSQL, empty strings, zero handle).
                If dt.Rows.Count = 0 Then Return

                Dim dr As DataRow = dt.Rows(0)
                For Each dc As DataColumn In dt.Columns
                    Dim strKey As String = dc.ColumnName
                    Select Case strKey
                        Case PARA_KEY_SERIES
                            ' Concatenating with "" turns a DBNull cell into an empty string
                            ' instead of raising a cast error.
                            strSeries = "" & dr(PARA_KEY_SERIES)
                        Case PARA_KEY_REQ_TYPE
                            ' The stored integer is converted straight to REQ_TYPE; for example a
                            ' stored 2 becomes SelectSQL.
                            typ = CInt(dr(PARA_KEY_REQ_TYPE))
                        Case PARA_KEY_OWNER_HANDLE
                            ' The handle was stored as a 32-bit integer by SaveXml, so it is
                            ' rebuilt from an Integer here.
                            Dim i As Integer = CInt(dr(PARA_KEY_OWNER_HANDLE))
                            hWnd = New IntPtr(i)
                        Case PARA_KEY_RESULT_PATH
                            strResultPath = CStr(dr(PARA_KEY_RESULT_PATH))
                        Case Else
                            ' Any column not matched above goes into the parameter dictionary,
                            ' which is how keys added with AddPara come back after a round trip.
                            dicPara.Add(strKey, "" & dr(strKey))
                    End Select
                Next

                Dim dtSQL As DataTable = m_ds.Tables(TRANSACT_SQL_TABLE_NAME)
                If dtSQL IsNot Nothing Then
                    ' Rows are sorted by IDX, the position SaveXml gave each statement, so the
                    ' list comes back in the order it was added; the "SQL" column name matches
                    ' TRANSACT_SQL_KEY_SQL.
                    Me.m_lstTransactSQL.AddRange((From r As DataRow In dtSQL.Rows Order By r(TRANSACT_SQL_KEY_IDX) Ascending
                                                 Select New TransactSQLInfo("" & r("SQL"), CInt(r(TRANSACT_SQL_KEY_TYPE)))))
                End If
            Catch ex As Exception
                ' Any read or conversion error is swallowed, leaving the fixed properties at their
                ' defaults.
                Return
            End Try
            ' The fixed properties are set only after the whole file has been read without error,
            ' so a partly read file never mixes its values with defaults.
            Me.Series = strSeries
            Me.Type = typ
            Me.OwnerHandle = hWnd
            Me.ResultPath = strResultPath

            m_dicPara = dicPara
        End Sub

        ''' <summary>
        ''' Returns Nothing when no table of that name was loaded or added.
        ''' </summary>
        Public Function GetTable(strName As String) As DataTable
            Return m_ds.Tables(strName)
        End Function
        ''' <summary>
        ''' Renames the passed table itself before merging; merging into an existing table of the
        ''' same name adds its rows to that table.
        ''' </summary>
        Public Sub AddTable(dt As DataTable, strName As String)
            dt.TableName = strName
            m_ds.Merge(dt)
        End Sub

        ''' <summary>
        ''' Dictionary.Add throws on a duplicate key, and a key equal to one of the four fixed
        ''' column names would make SaveXml fail when it adds the column twice.
        ''' </summary>
        Public Sub AddPara(strKey As String, strVal As String)
            m_dicPara.Add(strKey, strVal)
        End Sub

        ''' <summary>
        ''' Statements are written and read back in the order they are added here.
        ''' </summary>
        Public Sub AddExecuteSQL(strSQL As String, typ As TransactSQLInfo.TRANSACT_SQL_TYPE)
            m_lstTransactSQL.Add(New TransactSQLInfo(strSQL, typ))
        End Sub

        ''' <summary>
        ''' Rebuilds the parameter and SQL tables from current values on every call, so the method
        ''' can be called more than once and tables from AddTable are written along with them.
        ''' </summary>
        Public Sub SaveXml(strXMLFile As String)
            Dim dtPara As New DataTable
            dtPara.TableName = PARA_TABLE_NAME

            dtPara.Columns.Add(PARA_KEY_SERIES, GetType(String))
            dtPara.Columns.Add(PARA_KEY_REQ_TYPE, GetType(Integer))
            dtPara.Columns.Add(PARA_KEY_OWNER_HANDLE, GetType(Integer))
            dtPara.Columns.Add(PARA_KEY_RESULT_PATH, GetType(String))
            ' Each dictionary key becomes its own string column, so all parameters sit in a single
            ' row.
            For Each strKey As String In m_dicPara.Keys
                dtPara.Columns.Add(strKey, GetType(String))
            Next
            dtPara.AcceptChanges()

            Dim dr As DataRow = dtPara.NewRow
            dr(PARA_KEY_SERIES) = Me.Series
            dr(PARA_KEY_REQ_TYPE) = CInt(Me.Type)
            ' IntPtr.ToInt32 raises OverflowException if the handle value does not fit in 32 bits.
            dr(PARA_KEY_OWNER_HANDLE) = Me.OwnerHandle.ToInt32
            dr(PARA_KEY_RESULT_PATH) = Me.ResultPath
            For Each strKey As String In m_dicPara.Keys
                dr(strKey) = m_dicPara(strKey)
            Next
            dtPara.Rows.Add(dr)
            dtPara.AcceptChanges()

            ' REQ_PARA has no primary key, so any earlier REQ_PARA and EXECUTE_SQL tables are
            ' removed first and rebuilt from the current values. The reading constructor only looks at the first row.
            If m_ds.Tables.Contains(PARA_TABLE_NAME) Then m_ds.Tables.Remove(PARA_TABLE_NAME)
            If m_ds.Tables.Contains(TRANSACT_SQL_TABLE_NAME) Then m_ds.Tables.Remove(TRANSACT_SQL_TABLE_NAME)
            m_ds.Merge(dtPara)

            ' With an empty statement list no EXECUTE_SQL table is written, and the reading
            ' constructor then leaves the list empty.
            If m_lstTransactSQL.Count > 0 Then
                Dim dtSQL As New DataTable
                dtSQL.TableName = TRANSACT_SQL_TABLE_NAME
                dtSQL.Columns.Add(TRANSACT_SQL_KEY_SQL, GetType(String))
                dtSQL.Columns.Add(TRANSACT_SQL_KEY_TYPE, GetType(Integer))
                dtSQL.Columns.Add(TRANSACT_SQL_KEY_IDX, GetType(Integer))
                dtSQL.AcceptChanges()

                For i As Integer = 0 To m_lstTransactSQL.Count - 1
                    Dim info As TransactSQLInfo = m_lstTransactSQL(i)
                    Dim drSQL As DataRow = dtSQL.NewRow
                    drSQL(TRANSACT_SQL_KEY_SQL) = info.SQL
                    drSQL(TRANSACT_SQL_KEY_TYPE) = info.Type
                    ' IDX records the list position so the reader can restore order regardless of
                    ' row order in the file.
                    drSQL(TRANSACT_SQL_KEY_IDX) = i
                    dtSQL.Rows.Add(drSQL)
                Next
                dtSQL.AcceptChanges()

                m_ds.Merge(dtSQL)
            End If

            ' WriteSchema stores column types so the reader's ReadSchema gets Integer and String
            ' columns back rather than plain strings.
            m_ds.WriteXml(strXMLFile, XmlWriteMode.WriteSchema)
        End Sub
    End Class
    ''' <summary>
    ''' Shared by ParaInfo's writer and reader; the SQL and TYPE column names must stay the same on
    ''' both sides.
    ''' </summary>
    Public Const TRANSACT_SQL_TABLE_NAME As String = "EXECUTE_SQL"
    Public Const TRANSACT_SQL_KEY_SQL As String = "SQL"
    Public Const TRANSACT_SQL_KEY_IDX As String = "IDX"
    Public Const TRANSACT_SQL_KEY_TYPE As String = "TYPE"
    ''' <summary>
    ''' One statement of the ordered batch a request carries, paired with a type that tells the
    ''' receiving side how to treat it.
    ''' </summary>
    Public Class TransactSQLInfo
        Public Property SQL As String
        Public Property Type As TRANSACT_SQL_TYPE

        ''' <summary>
        ''' Saved as an integer in the TYPE column, so member order here fixes the stored values
        ''' (Execute is 0, NoData is 4).
        ''' </summary>
        Public Enum TRANSACT_SQL_TYPE
            Execute
            ExecCond
            ExecCondNot
            IsSystemDiv

            NoData
        End Enum

        Public Sub New(strSQL As String, typ As TRANSACT_SQL_TYPE)
            Me.SQL = strSQL
            Me.Type = typ
        End Sub
    End Class

    Public Const MNG_RESULT_OK As Integer = 0
    Public Const MNG_RESULT_ERR As Integer = 1
    Public Const RESULT_DATA_TABLE_NAME As String = "DATA"
    Public Const RESULT_SPEC_DATA_TABLE_NAME As String = "SPEC_DATA"
    Public Const RESULT_SPEC_IMAGE_TABLE_NAME As String = "SPEC_IMAGE"

    Private Const RESULT_DATASET_NAME As String = "RESULTS"
    Private Const RESULT_INFO_TABLE_NAME As String = "INFO"
    Private Const RESULT_KEY_AVAILABLE As String = "AVAILABLE"
    Private Const RESULT_KEY_DB_PATH As String = "DB_PATH"
    Private Const RESULT_KEY_MSG As String = "MESSAGE"

    ''' <summary>
    ''' The result counterpart of ParaInfo: a single INFO row plus any data tables, such as those
    ''' named by the RESULT_ constants above.
    ''' </summary>
    Public Class DBResult
        Public Property Available As Boolean = False
        Public Property DBPath As String = ""
        Public Property Message As String = ""
        Private m_ds As DataSet

        Public Sub New()
            m_ds = New DataSet()
            m_ds.DataSetName = RESULT_DATASET_NAME
        End Sub

        ''' <summary>
        ''' As with ParaInfo, an empty INFO table or any read error leaves Available False and both
        ''' strings empty.
        ''' </summary>
        Public Sub New(strXMLFile As String)
            Dim blnVal As Boolean = False
            Dim strDBPath As String = ""
            Dim strMsg As String = ""
            Dim dt As DataTable = Nothing
            Try
                m_ds = New DataSet
                m_ds.ReadXml(strXMLFile, XmlReadMode.ReadSchema)

                Dim dtInfo As DataTable = m_ds.Tables(RESULT_INFO_TABLE_NAME)
                If dtInfo.Rows.Count = 0 Then Return

                Dim dr As DataRow = dtInfo.Rows(0)
                ' CBool accepts the Boolean written by SaveXml because the schema is read back
                ' with the file.
                blnVal = CBool(dr(RESULT_KEY_AVAILABLE))
                strDBPath = "" & dr(RESULT_KEY_DB_PATH)
                strMsg = "" & dr(RESULT_KEY_MSG)
            Catch ex As Exception
                Return
            End Try
            Me.Available = blnVal
            Me.DBPath = strDBPath
            Me.Message = strMsg
        End Sub

        ''' <summary>
        ''' Only the INFO table is built here; tables added through AddTable are already in m_ds and
        ''' are written with it.
        ''' </summary>
        Public Sub SaveXml(strXMLFile As String)
            Dim dt As New DataTable
            dt.TableName = RESULT_INFO_TABLE_NAME

            dt.Columns.Add(RESULT_KEY_AVAILABLE, GetType(Boolean))
            dt.Columns.Add(RESULT_KEY_DB_PATH, GetType(String))
            dt.Columns.Add(RESULT_KEY_MSG, GetType(String))
            dt.AcceptChanges()

            Dim dr As DataRow = dt.NewRow
            dr(RESULT_KEY_AVAILABLE) = Me.Available
            dr(RESULT_KEY_DB_PATH) = Me.DBPath
            dr(RESULT_KEY_MSG) = Me.Message
            dt.Rows.Add(dr)
            dt.AcceptChanges()

            ' INFO has no primary key, so merging appends a row, and the reader only takes the
            ' first INFO row.
            m_ds.Merge(dt)

            m_ds.WriteXml(strXMLFile, XmlWriteMode.WriteSchema)
        End Sub

        Public Function GetTable(strName As String) As DataTable
            Return m_ds.Tables(strName)
        End Function
        ''' <summary>
        ''' Same behaviour as ParaInfo.AddTable: renames the caller's table and merges it.
        ''' </summary>
        Public Sub AddTable(dt As DataTable, strName As String)
            dt.TableName = strName
            m_ds.Merge(dt)
        End Sub

    End Class

    Public Const DEFAULT_DB_NAME As String = "ExampleDB.dbf"

    ''' <summary>
    ''' Clone files always go under the fixed FileName inside the per-user folder for the given
    ''' product name.
    ''' </summary>
    Public Class CopyDB
        Public m_strDBClonePath As String
        Public Const FileName As String = "NEXCloneDB.dbf"
        Public intAvailable As Integer
        Public Sub New()
            m_strDBClonePath = ""
            intAvailable = 0
        End Sub
        ''' <summary>
        ''' Returns the full clone path only if the file exists there, otherwise an empty string, so
        ''' callers can test for "" instead of checking the file themselves.
        ''' </summary>
        Public Function GetCopyPath(ProductName As String) As String
            Dim DBPath As String = clsUtil_CW.GetAppUserPath(ProductName)

            Dim cloneDBPath = DBPath & "\" & "NEXCloneDB.dbf"

            If IO.File.Exists(cloneDBPath) = False Then
                cloneDBPath = ""
            End If

            Return cloneDBPath

        End Function
        ''' <summary>
        ''' Returns False without copying when the source is missing; otherwise the copy overwrites
        ''' any earlier clone and True is returned.
        ''' </summary>
        Public Function MakeDBClone(strDBPath As String, ProductName As String) As Boolean
            If IO.File.Exists(strDBPath) = False Then
                Return False
            End If

            Dim DBPath As String = clsUtil_CW.GetAppUserPath(ProductName)

            Dim cloneDBPath = DBPath & "\" & FileName

            ' File.Copy can still throw (for example on a locked file or a missing folder); such
            ' errors are not caught here.
            IO.File.Copy(strDBPath, cloneDBPath, True)

            Return True

        End Function

        ''' <summary>
        ''' Works only from m_strDBClonePath and clears it whether or not the file was still
        ''' present, so repeated calls do nothing.
        ''' </summary>
        Public Sub DelDBClone()
            If m_strDBClonePath = "" Then
                Return
            End If

            If IO.File.Exists(m_strDBClonePath) = False Then
                m_strDBClonePath = ""
                Return
            End If

            IO.File.Delete(m_strDBClonePath)
            m_strDBClonePath = ""
        End Sub

    End Class
    ''' <summary>
    ''' Keeps the keyword-to-terms map in a file named FileName in the per-user folder; the file
    ''' lives only between a SaveXml and the next ReadXml, which deletes it.
    ''' </summary>
    Public Class ThesaurusInfo
        Public Const FileName As String = "NEXThesaurus.xml"

        Private Const TG_KTY As String = "KeyWD"
        Private Const TG_STR As String = "StrWD"
        Private Const ITME_KEY As String = "Key"

        ''' <summary>
        ''' Writes one KeyWD element per keyword with its text in the Key attribute and one StrWD
        ''' child per term; SortedDictionary puts keywords in sorted order.
        ''' </summary>
        Public Sub SaveXml(dicObj As SortedDictionary(Of String, List(Of String)), ByVal ProductName As String)

            Dim xml_doc As New Xml.XmlDocument
            Dim xml_root As Xml.XmlElement

            xml_root = xml_doc.CreateElement("root")
            xml_doc.AppendChild(xml_root)

            ' A keyword with an empty list still gets a KeyWD element, so it survives the round
            ' trip as a key with no terms.
            For Each keyword As String In dicObj.Keys
                Dim lstTB As List(Of String)
                Dim xml_Ele As Xml.XmlElement
                Dim xml_str As Xml.XmlElement
                Dim xml_val As Xml.XmlNode

                xml_Ele = xml_doc.CreateElement(TG_KTY)
                xml_Ele.SetAttribute(ITME_KEY, keyword)
                xml_root.AppendChild(xml_Ele)
                lstTB = dicObj(keyword)

                For Each val As String In lstTB

                    xml_str = xml_doc.CreateElement(TG_STR)
                    xml_Ele.AppendChild(xml_str)
                    xml_val = xml_doc.CreateNode(Xml.XmlNodeType.Text, "", "")
                    xml_val.Value = val
                    xml_str.AppendChild(xml_val)
                Next
            Next
            ' Save overwrites any existing thesaurus file in the product's user folder.
            Dim strDBPath As String = clsUtil_CW.GetAppUserPath(ProductName)

            Dim xmlFilePath = strDBPath & "\" & "NEXThesaurus.xml"

            xml_doc.Save(xmlFilePath)
        End Sub

        ''' <summary>
        ''' Adds entries to the caller's dictionary, which must already exist; nothing happens when
        ''' the file is absent.
        ''' </summary>
        Public Sub ReadXml(ByRef dicObj As SortedDictionary(Of String, List(Of String)), ByVal ProductName As String)
            Dim strDBPath As String = clsUtil_CW.GetAppUserPath(ProductName)

            Dim xmlFilePath = strDBPath & "\" & "NEXThesaurus.xml"

            Dim xml_doc As Xml.XmlDocument
            Dim xml_root As Xml.XmlElement

            If IO.File.Exists(xmlFilePath) Then
                xml_doc = New Xml.XmlDocument
                ' With no resolver the document cannot pull in external DTDs or entities while
                ' loading.
                xml_doc.XmlResolver = Nothing
                xml_doc.Load(xmlFilePath)

                xml_root = xml_doc.DocumentElement

                ' GetElementsByTagName matches KeyWD elements at any depth below the root, and
                ' StrWD below likewise matches nested elements.
                Dim xml_Eles As Xml.XmlNodeList = xml_root.GetElementsByTagName(TG_KTY)

                For Each xml_Ele As Xml.XmlElement In xml_Eles
                    Dim keyword As String
                    Dim xml_strNL As Xml.XmlNodeList

                    keyword = xml_Ele.GetAttribute(ITME_KEY)
                    xml_strNL = xml_Ele.GetElementsByTagName(TG_STR)

                    Dim lstTB As New List(Of String)

                    For Each xml_str As Xml.XmlElement In xml_strNL
                        Dim val As String

                        val = xml_str.InnerText
                        lstTB.Add(val)
                    Next
                    ' Keywords already in the dictionary keep their existing terms; for duplicate
                    ' keywords in the file only the first one read is taken.
                    If dicObj.ContainsKey(keyword) = False Then
                        dicObj.Add(keyword, lstTB)
                    End If
                Next

                ' The file is removed after loading, so a second ReadXml with no SaveXml in
                ' between adds nothing.
                IO.File.Delete(xmlFilePath)
            End If
        End Sub
    End Class
End Class

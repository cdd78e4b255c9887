' Entry point of a helper process. It parses the first argument into request parameters and stores
' the series, result file path and owner window in public module fields. It then runs exactly one
' business-logic call chosen by the request type. Success returns exit code 0; failure or an
' unhandled type returns 1. The DataTable fields and m_htParaUser are filled only for document
' import, by SetImportDocInit, from an XML file in the application base folder.
Option Strict On

Imports System.IO

Module modAddInDBMng_StartUpCW

    ''' <summary>
    ''' File name only; SetImportDocInit combines it with the base path.
    ''' </summary>
    Public Const XML_INFO As String = "PatStoryInfo.tmp"

    Public m_strSeries As String = ""

    Public m_hWndOwner As IntPtr = IntPtr.Zero
    Public m_hWndZ As IntPtr = IntPtr.Zero
    Public m_strDBPath As String = ""
    Public m_strResultXML As String = ""
    Public m_htParaUser As Hashtable
    Public m_strProductID As String = ""

    Public m_dtFormInfo As DataTable
    Public m_dtFormName As DataTable
    Public m_dtDocKeyword As DataTable
    Public m_dtDocItem As DataTable
    Public m_dtDocName As DataTable
    Public m_dtFeePayment As DataTable
    Public m_dtSpecialNote As DataTable
    Public m_strWorkFolder As String

    ''' <summary>
    ''' Runs on a single-threaded apartment, which Windows Forms dialogs require.
    ''' </summary>
    <STAThread()>
    Function Main(ByVal ParamArray args As String()) As Integer

        ' With no arguments, the process exits with 1 before reading anything. Any arguments after
        ' the first are ignored.
        If args.Length = 0 Then
            Return 1
        End If

        Const PARAKEY_NEX_THS_MODE As String = "NEX_THS_MODE"

        Dim paraInfo = New AddInDB_BL_CW.ParaInfo(args(0))
        m_strSeries = paraInfo.Series
        ' The series is pushed into the log and database classes before dispatch, so every later
        ' call sees it.
        clsLog_CW.ProductName = m_strSeries
        clsPatStory_DBCommon_CW.DRALARATermDB.ProductName = m_strSeries

        ' 结果返回文件
        m_strResultXML = paraInfo.ResultPath

        'ヘルプ用にMDIヘルプ情報を保持
        m_hWndOwner = paraInfo.OwnerHandle

        Dim reqType As AddInDB_BL_CW.REQ_TYPE = paraInfo.Type

        Dim dicPara As Dictionary(Of String, String) = paraInfo.ParaDic

        '処理が成功したかどうかのフラグ
        Dim isSucess As Boolean = False

        Select Case reqType

            ' The Dictionary indexer throws KeyNotFoundException for an absent key. Every key read
            ' in these branches must therefore be supplied, except CHECK_LIMIT, which is checked
            ' first.
            Case AddInDB_BL_CW.REQ_TYPE.SelectSQL_NexD

                ' SQL分（ＮtoＤ時）

                ' GetNexDispSQLの中で、ShowNexと様々な作業
                isSucess = AddInDBMng_BL_CW.GetNexDispSQL(dicPara("TARGET_ITEM_ID"),
                                                          dicPara("NEX_KEYWORDS1"),
                                                          dicPara("NEX_KEYWORDS2"),
                                                          dicPara("NEX_ACCEPTLIST"))

            Case AddInDB_BL_CW.REQ_TYPE.SelectSQL_NexC

                ' SQL分（ＮtoＣ時） （知识拡张形式，含特征语句形式）
                ' GetNexClaimSQLの中で、ShowNexと様々な作業
                isSucess = CBool(AddInDBMng_BL_CW.GetNexClaimSQL(dicPara("NEX_KEYWORDS1"),
                                                                    dicPara("NEX_ACCEPTLIST")))


            ' Types not listed end with 1.
            Case AddInDB_BL_CW.REQ_TYPE.MakeDBClone

                ' 検索用のデータベース複製
                isSucess = CBool(AddInDBMng_BL_CW.CopyDB())

            Case AddInDB_BL_CW.REQ_TYPE.ThesaurusAction

                ' The mode string goes through CInt and then becomes the enum. For example, "2"
                ' becomes the THS_MODE member with value 2, while non-numeric text throws.
                isSucess = CBool(AddInDBMng_BL_CW.ThesaurusJump(CType(CInt(dicPara(PARAKEY_NEX_THS_MODE)), AddInDB_BL_CW.THS_MODE),
                                                                    dicPara("NEX_KEYWORDS1"),
                                                                    dicPara("NEX_KEYWORDS2")))

            Case AddInDB_BL_CW.REQ_TYPE.AvailableDB

                isSucess = AddInDBMng_BL_CW.AbailableDB()

            Case AddInDB_BL_CW.REQ_TYPE.SetUpDB

                isSucess = AddInDBMng_BL_CW.SetUpDB()

            Case AddInDB_BL_CW.REQ_TYPE.SelectSQL

                ' CHECK_LIMIT is optional and defaults to False when the key is absent.
                Dim isCheckLimit As Boolean = False

                If dicPara.ContainsKey("CHECK_LIMIT") Then
                    isCheckLimit = clsUtil_CW.ConvStrToBln(dicPara("CHECK_LIMIT"))
                End If
                '　汎用的なSQL分
                isSucess = AddInDBMng_BL_CW.GetDataTable(dicPara("SQL"), isCheckLimit)

            Case AddInDB_BL_CW.REQ_TYPE.ExecuteSQL

                ' 執行系のSQL文（UpDate,Insert,Delete)
                ' SQL分
                ' XmlProviderのExecuteSQL関数
                '  -> DoSQLs関数（複数）　->DoSQL関数（単体）　をコールする。
                isSucess = AddInDBMng_BL_CW.ExecuteSQLs(paraInfo.TransactSQLList)

            Case AddInDB_BL_CW.REQ_TYPE.GetSpecData

                ' 个例数据通用处理
                ' 数据查找
                Dim dt As DataTable = paraInfo.GetTable("SEARCH_PARA")

                isSucess = AddInDBMng_BL_CW.GetSpecDataTable(dt, dicPara)

            ' The module tables and user parameters are loaded first, so they are in place before
            ' ImportSpecData runs.
            Case AddInDB_BL_CW.REQ_TYPE.ImportDocData

                ' 初始化
                SetImportDocInit()

                isSucess = AddInDBMng_BL_CW.ImportSpecData(paraInfo.GetTable("IMPORT_DOC"),
                                                clsUtil_CW.ConvStrToBln(dicPara("REQ_IMAGE")))

            Case AddInDB_BL_CW.REQ_TYPE.SelectSQL_Excel

                isSucess = AddInDBMng_BL_CW.GetExcelDataTable(dicPara("EXCEL_FILE"), dicPara("SQL"))

            Case AddInDB_BL_CW.REQ_TYPE.ExcelSchema

                isSucess = AddInDBMng_BL_CW.GetExcelTableSchema(dicPara("EXCEL_FILE"))

        End Select

        If isSucess Then
            Return 0
        Else
            Return 1
        End If

    End Function

    Private Sub SetImportDocInit()
        Dim ds As DataSet = New DataSet
        Dim strXMLInfoPath As String = IO.Path.Combine(clsUtil_CW.GetBasePath(), XML_INFO)
        ' ReadSchema applies the schema embedded in the file. A table name missing from it leaves
        ' the matching field Nothing.
        ds.ReadXml(strXMLInfoPath, XmlReadMode.ReadSchema)

        '構造情報をテーブル毎に分解
        m_dtFormInfo = ds.Tables("COMMON_FORM_INFO")

        m_dtFormName = ds.Tables("FORM_NAME")
        m_dtDocKeyword = ds.Tables("DOC_KEYWORD")
        m_dtDocItem = ds.Tables("DOC_ITEM")
        m_dtDocName = ds.Tables("DOC_NAME")
        m_dtFeePayment = ds.Tables("FEE_PAYMENT")
        m_dtSpecialNote = ds.Tables("SPECIAL_NOTE")

        'パラメータの取得
        m_htParaUser = clsUtil_CW.GetAppUserPara("")

    End Sub

End Module

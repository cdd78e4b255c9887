' Defines two XML-backed records and an add-in interface. ParaInfo holds request parameters:
' series, request type, language, owner window handle and result path. UserInfo holds a result:
' availability, series, product ID, product key and limit. In each class, SaveXml writes one row
' under fixed table and column names with an inline schema, and the file constructor reads the
' first row of that table back, so a file written by one class instance can be reloaded into the
' same class. IIBRAddIn declares the single method through which an implementer receives a
' UserInfo.
Imports System
Imports System.Data

Public Class DRALARAAddin_BL
    Public Const MNG_RESULT_OK As Integer = 0
    Public Const MNG_RESULT_ERR As Integer = 1

    'MNG Para Keys
    Private Const PARA_DATASET_NAME As String = "PARAMS"
    ''' <summary>
    ''' The table and column names below are shared by the ParaInfo reader and writer; renaming one
    ''' means files written with the old name no longer load and fall back to defaults.
    ''' </summary>
    Private Const PARA_TABLE_NAME As String = "REQ_PARA"
    Private Const PARA_KEY_SERIES As String = "SERIES"
    Private Const PARA_KEY_REQ_TYPE As String = "REQ_TYPE"
    Private Const PARA_KEY_LANG_TYPE As String = "LANG_TYPE"
    Private Const PARA_KEY_OWNER_HANDLE As String = "OWNER_HANDLE"
    Private Const PARA_KEY_RESULT_PATH As String = "RESULT_PATH"

    'MNG Result Keys
    Private Const RESULT_DATASET_NAME As String = "RESULTS"
    ''' <summary>
    ''' The result table and column names are shared by the UserInfo reader and writer in the same
    ''' way.
    ''' </summary>
    Private Const RESULT_TABLE_NAME As String = "AUTH_RESULT"
    Private Const RESULT_KEY_AVAILABLE As String = "AVAILABLE"
    Private Const RESULT_KEY_SERIES As String = "SERIES"
    Private Const RESULT_KEY_ID As String = "ID"
    Private Const RESULT_KEY_P_KEY As String = "P_KEY"
    Private Const RESULT_KEY_LIMIT As String = "LIMIT"

    Public Class ParaInfo
        ''' <summary>
        ''' Saved to XML as its integer value (Status = 0, Regist = 1), so reordering or inserting
        ''' members changes the meaning of files already written.
        ''' </summary>
        Public Enum REQ_TYPE
            Status = 0
            Regist
        End Enum

        ''' <summary>
        ''' Stored as an integer too: JP = 0, EN = 1, CN = 2.
        ''' </summary>
        Public Enum LANG_TYPE
            JP = 0
            EN
            CN
        End Enum

        ''' <summary>
        ''' These initial values are what a caller sees whenever the file constructor cannot read
        ''' the file.
        ''' </summary>
        Public Property Series As String = ""
        Public Property ReqType As REQ_TYPE = REQ_TYPE.Status
        Public Property OwnerHandle As IntPtr = IntPtr.Zero
        Public Property ResultPath As String = ""
        Public Property Language As LANG_TYPE = LANG_TYPE.EN

        Sub New()
        End Sub

        ''' <summary>
        ''' Reads into locals first and copies them to the properties only after every column has
        ''' converted, so any failure leaves all properties at their defaults rather than a partial
        ''' mix.
        ''' </summary>
        Sub New(strXMLFile As String)
            Dim strSeries As String = ""
            Dim eReqType As REQ_TYPE = REQ_TYPE.Status
            Dim handle As IntPtr = IntPtr.Zero
            Dim strResultPath As String = ""
            Dim lang As LANG_TYPE = LANG_TYPE.EN

            Try
                Dim intHandle As Integer
                Dim row As DataRow
                Dim dataSet As DataSet
                Dim tbl As DataTable

                dataSet = New DataSet()
                ' ReadSchema uses the inline schema written by SaveXml, so the columns come back
                ' with their saved types.
                dataSet.ReadXml(strXMLFile, XmlReadMode.ReadSchema)

                ' If the table is missing, tbl is Nothing and the next line throws, which the
                ' Catch turns into a defaults-only result; an empty table returns early with the
                ' same outcome.
                tbl = dataSet.Tables(PARA_TABLE_NAME)
                If tbl.Rows.Count = 0 Then Return

                row = tbl.Rows(0)
                strSeries = "" & row(PARA_KEY_SERIES)
                eReqType = CType(CInt(row(PARA_KEY_REQ_TYPE)), REQ_TYPE)
                lang = CType(CInt(row(PARA_KEY_LANG_TYPE)), LANG_TYPE)
                ' The handle travels as a 32-bit integer and is widened back into an IntPtr here.
                intHandle = CInt(row(PARA_KEY_OWNER_HANDLE))
                handle = New IntPtr(intHandle)
                strResultPath = CStr(row(PARA_KEY_RESULT_PATH))
            Catch ex As Exception
                Return
            End Try

            Series = strSeries
            ReqType = eReqType
            Language = lang
            OwnerHandle = handle
            ResultPath = strResultPath
        End Sub

        ''' <summary>
        ''' Builds a single-row table whose typed columns mirror what the file constructor reads,
        ''' then writes it out.
        ''' </summary>
        Sub SaveXml(strXMLFile As String)
            Dim tbl As New DataTable
            tbl.TableName = PARA_TABLE_NAME
            tbl.Columns.Add(PARA_KEY_SERIES, GetType(String))
            tbl.Columns.Add(PARA_KEY_REQ_TYPE, GetType(Integer))
            tbl.Columns.Add(PARA_KEY_LANG_TYPE, GetType(Integer))
            tbl.Columns.Add(PARA_KEY_OWNER_HANDLE, GetType(Integer))
            tbl.Columns.Add(PARA_KEY_RESULT_PATH, GetType(String))
            tbl.AcceptChanges()

            Dim row As DataRow
            row = tbl.NewRow

            row(PARA_KEY_SERIES) = Series
            ' Enum values go into Integer columns, e.g. ReqType Regist is stored as 1 and Language
            ' CN as 2.
            row(PARA_KEY_REQ_TYPE) = ReqType
            row(PARA_KEY_LANG_TYPE) = Language
            ' ToInt32 throws OverflowException when the handle value does not fit in 32 bits, and
            ' the file is then not written.
            row(PARA_KEY_OWNER_HANDLE) = OwnerHandle.ToInt32
            row(PARA_KEY_RESULT_PATH) = ResultPath
            tbl.Rows.Add(row)
            tbl.AcceptChanges()

            Dim dataSet As DataSet = New DataSet
            dataSet.DataSetName = PARA_DATASET_NAME
            ' Merge places the table in a DataSet named PARAMS, which becomes the XML root;
            ' WriteSchema embeds the column types that the ReadSchema call in the constructor
            ' relies on.
            dataSet.Merge(tbl)
            dataSet.WriteXml(strXMLFile, XmlWriteMode.WriteSchema)
        End Sub
    End Class

    Class UserInfo
        Public Property Available As Boolean = False
        Public Property Series As String = ""
        Public Property ProductID As String = ""
        Public Property ProductKey As String = ""
        Public Property Limit As String = ""

        Sub New()
        End Sub

        ''' <summary>
        ''' Same all-or-nothing pattern as ParaInfo: a missing file, a missing table, an empty table
        ''' or a failed conversion all leave Available False and every string empty.
        ''' </summary>
        Sub New(strXMLFile As String)
            'Defult Result if reading XML Failed
            Dim blnAvail As Boolean = False
            Dim strSeries, strProductID, strProductKey, strLimit As String
            strSeries = ""
            strProductID = ""
            strProductKey = ""
            strLimit = ""

            Dim dataSet As DataSet
            Dim tbl As DataTable
            Dim row As DataRow
            Try
                dataSet = New DataSet()
                dataSet.ReadXml(strXMLFile, XmlReadMode.ReadSchema)

                tbl = dataSet.Tables(RESULT_TABLE_NAME)
                If tbl.Rows.Count = 0 Then Return

                row = tbl.Rows(0)
                ' CBool relies on the column being read back as Boolean through the embedded
                ' schema.
                blnAvail = CBool(row(RESULT_KEY_AVAILABLE))
                strSeries = "" & row(RESULT_KEY_SERIES)
                strProductID = "" & row(RESULT_KEY_ID)
                strProductKey = "" & row(RESULT_KEY_P_KEY)
                strLimit = "" & row(RESULT_KEY_LIMIT)
            Catch ex As Exception
                Return
            End Try

            Available = blnAvail
            Series = strSeries
            ProductID = strProductID
            ProductKey = strProductKey
            Limit = strLimit
        End Sub

        ''' <summary>
        ''' Writes one row under the RESULTS DataSet name with an inline schema, matching what the
        ''' UserInfo file constructor expects.
        ''' </summary>
        Sub SaveXml(strXMLFile As String)
            Dim tbl As New DataTable
            tbl.TableName = RESULT_TABLE_NAME
            tbl.Columns.Add(RESULT_KEY_AVAILABLE, GetType(Boolean))
            tbl.Columns.Add(RESULT_KEY_SERIES, GetType(String))
            tbl.Columns.Add(RESULT_KEY_ID, GetType(String))
            tbl.Columns.Add(RESULT_KEY_P_KEY, GetType(String))
            tbl.Columns.Add(RESULT_KEY_LIMIT, GetType(String))
            tbl.AcceptChanges()

            Dim row As DataRow
            row = tbl.NewRow

            row(RESULT_KEY_AVAILABLE) = Available
            row(RESULT_KEY_SERIES) = Series
            row(RESULT_KEY_ID) = ProductID
            row(RESULT_KEY_P_KEY) = ProductKey
            row(RESULT_KEY_LIMIT) = Limit

            tbl.Rows.Add(row)
            tbl.AcceptChanges()

            Dim dataSet As DataSet = New DataSet
            dataSet.DataSetName = RESULT_DATASET_NAME
            dataSet.Merge(tbl)
            dataSet.WriteXml(strXMLFile, XmlWriteMode.WriteSchema)
        End Sub
    End Class

    'DRALARAAddIn 接口所必须实现的方法。
    Interface IIBRAddIn
        ''' <summary>
        ''' The single member an implementer must provide; its Boolean return is left for the
        ''' implementer to define.
        ''' </summary>
        Function SetFunctionAvailable(ui As UserInfo) As Boolean
    End Interface
End Class

' Keeps a patent document's data in the nested DocData class and adds shared text helpers to the
' outer class. DocData holds file names, work DataTables, a memo table, figure and table images,
' and per-type DocInfo entries, and exposes them through properties. Both constructors pass all
' loading to CreateData. The four body properties go through GetDocBody and SetDocBody with a type
' key such as "APPLICATION". Modification state is split between a local flag and the DocInfo
' entries, and the image lists are released through Dispose. The helpers classify formula numbers,
' group chemical signs without duplicates and test whether text is made only of alphabetic words.
Option Strict Off
Option Explicit On 

Imports AddInDBMng_CW.Utility
Imports AddInDBMng_CW.PatentDocManager_CW
Imports System.Text.RegularExpressions
Imports System.Xml
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL.AppliClaimSummaryData
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL.FigureInfo

Partial Public Class clsPatStory_DocCommon_CW

#Region " 変換後データ管理クラス "

    Partial Public Class DocData
        Implements IDisposable

        ''' <summary>
        ''' Major and minor numbers of the data format this class treats as current;
        ''' m_verCurrentPSData is a separate Version field and is not built from these here.
        ''' </summary>
        Private Const PAT_STORY_DATA_FILE_FORMAT_CURRENT_VERSION_MAJOR As Integer = 5
        Private Const PAT_STORY_DATA_FILE_FORMAT_CURRENT_VERSION_MINOR As Integer = 1
        Private Const PAT_STORY_DATA_URI As String = "PatStory.xml"

        ''' <summary>
        ''' Names for the dataset, its tables and its column keys, kept as constants so every
        ''' reference to a table or key uses the same spelling.
        ''' </summary>
        Private Const DATASET_NAME As String = "PatStoryData"
        Private Const TABLE_FIGURE_SIGN_AREAS As String = "FIGURE_SIGN_AREAS"
        Private Const TABLE_TABLE_ETC_TEXT_AREAS As String = "TABLE_ETC_TEXT_AREAS"
        Private Const TABLE_DOC_BODY As String = "DOC_BODY"
        Private Const KEY_SIGN As String = "SIGN"
        Private Const KEY_X As String = "X"
        Private Const KEY_Y As String = "Y"
        Private Const KEY_WIDTH As String = "WIDTH"
        Private Const KEY_HEIGHT As String = "HEIGHT"
        Private Const KEY_EXPONENT As String = "EXPONENT"
        Private Const KEY_UNIT As String = "UNIT"
        Private Const KEY_KEYWORD As String = "KEYWORD"
        Private Const KEY_EXCEPTWORD As String = "EXCEPTWORD"
        Private Const KEY_SAME_PARA_ON_COL As String = "SAME_PARA_ON_COL"
        Private Const KEY_SAME_PARA_ON_ROW As String = "SAME_PARA_ON_ROW"
        Private Const KEY_TARGET_IDX As String = "TARGET_IDX"
        Private Const KEY_DISPLAY_ANGLE As String = "DISPLAY_ANGLE"
        Private Const KEY_DOC_ANGLE As String = "DOC_ANGLE"
        Private Const KEY_ALLOW_CHECK_SIGN As String = "ALLOW_CHECK_SIGN"
        Private Const KEY_ALLOW_CHECK_TEXT As String = "ALLOW_CHECK_TEXT"
        Private Const KEY_IMAGE_FORMAT As String = "IMAGE_FORMAT"
        Private Const KEY_LUMINANCE_CUT_OFF As String = "LUMINANCE_CUT_OFF"

        ''' <summary>
        ''' File-name fields start as empty strings rather than Nothing, so the getters below return
        ''' "" until a value is set.
        ''' </summary>
        Private m_strPSFileName As String = ""
        Private m_strFile_Application As String = ""
        Private m_strFile_Specification As String = ""
        Private m_strFile_Claim As String = ""
        Private m_strFile_Summary As String = ""
        Private m_strFile_Figure As String = ""

        '変数の定義（ワーク色）
        Private m_dtPatentInfo_Work As DataTable                       '出願状態情報
        Private m_dtApplicantInfo_Work As DataTable                    '出願人
        Private m_dtInventorInfo_Work As DataTable                     '発明者
        Private m_dtAgentInfo_Work As DataTable                        '代理人
        Private m_dtPriority_Work As DataTable                         '優先権
        Private m_dtPriority_Paris_Work As DataTable                 'パリ
        Private m_dtCommonDoc_Work As DataTable                        '文書情報
        Private m_dtFigure_Work As DataTable                           '図面
        Private m_dtTableEtc_Work As DataTable                         '表など
        Private m_dtMemo_Work As DataTable                             'メモ
        ''' <summary>
        ''' Only the class-level half of the dirty state; IsModified also checks every DocInfo
        ''' entry, so this flag alone does not show whether edits exist.
        ''' </summary>
        Private m_blnIsModified As Boolean = False

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' 添付の書式バージョン
        Private m_verCurrentPSData As Version

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' メモ用Hashtable
        Private m_htDocMemo As New Hashtable

        ''内部データ変換エラー発生フラグ
        Private m_blnConvErr As Boolean = False

        Private m_blnReadOnly As Boolean = False

        '添付されたDocument Img（画像）
        Private m_lstImgFigure As New List(Of DocDataImage)
        Private m_lstImgTableEtc As New List(Of DocDataImage)

        '文書番号
        Private m_strDocNo As String = ""


        '国内出願=False、PCT出願=Trueのフラグ
        Private m_blnIsPCT As Boolean = False

        Private m_dtc As clsPatStory_DocCommon_CW.DataCheck = Nothing

        '「キャンセル」ボタンが押された場合、True
        Private m_blnCancelled As Boolean = False

        '特許/実用のフラグ
        Private m_blnIsTokkyo As Boolean = True

        '出願時の発明の名称
        Private m_strOriginalPatentName As String = ""

        ''' <summary>
        ''' DocInfo entries keyed by document type string; the IsModified getter scans them and its
        ''' setter resets them, so an entry added here takes part in both.
        ''' </summary>
        Private m_dicDocInfo As New Dictionary(Of String, DocInfo)

        ''' <summary>
        ''' Guard that makes Dispose run its release work once; later calls find it True and do
        ''' nothing.
        ''' </summary>
        Private m_blnDisposed As Boolean = False

        '明細書等の図面引用符号チェック結果
        Private m_fdc As FigureDocCheckForN = Nothing

        Private m_frmOwner As Form = Nothing

        ''' <summary>
        ''' コンストラクタ(初期値を設定する。)
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal frmOwner As Form, Optional ByVal strFile As String = "", Optional ByVal blnShowConvMsg As Boolean = True, Optional ByVal blnReqImage As Boolean = True, Optional ByVal blnCheckDoc As Boolean = True, Optional ByVal blnIsGrayScale As Boolean = False, Optional ByVal blnKeepAttrTag As Boolean = False, Optional ByVal blnCheckFigImgID As Boolean = False)
            ' The owner is stored before CreateData runs, so CreateData can already see it; the
            ' overload below leaves m_frmOwner as Nothing.
            m_frmOwner = frmOwner
            CreateData(strFile, blnShowConvMsg, blnReqImage, blnCheckDoc, blnIsGrayScale, blnKeepAttrTag, blnCheckFigImgID)
        End Sub

        ''' <summary>
        ''' Same loading as the overload above, but without an owner form.
        ''' </summary>
        Public Sub New(Optional ByVal strFile As String = "", Optional ByVal blnShowConvMsg As Boolean = True, Optional ByVal blnReqImage As Boolean = True, Optional ByVal blnCheckDoc As Boolean = True, Optional ByVal blnIsGrayScale As Boolean = False, Optional ByVal blnKeepAttrTag As Boolean = False, Optional ByVal blnCheckFigImgID As Boolean = False)
            CreateData(strFile, blnShowConvMsg, blnReqImage, blnCheckDoc, blnIsGrayScale, blnKeepAttrTag, blnCheckFigImgID)
        End Sub

        ''' <summary>
        ''' Standard dispose pattern: images are released only when disposing is True, but the flag
        ''' is set in both cases, so a later call with True no longer releases them.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            If Not m_blnDisposed Then
                If disposing Then
                    DisposeImage(m_lstImgFigure)
                    DisposeImage(m_lstImgTableEtc)
                End If

                m_blnDisposed = True
            End If

        End Sub
#Region "プロパティ"
        '添付ファイル 
        Public ReadOnly Property PSFileName() As String
            Get
                PSFileName = m_strPSFileName
            End Get
        End Property

        '出願から請求項までのpdfファイル名 
        Public Property ApplicationFileName() As String
            Get
                ApplicationFileName = m_strFile_Application
            End Get
            Set(ByVal Value As String)
                m_strFile_Application = Value
            End Set
        End Property

        '明細書のpdfファイル名
        Public Property SpecificationFileName() As String
            Get
                SpecificationFileName = m_strFile_Specification
            End Get
            Set(ByVal Value As String)
                m_strFile_Specification = Value
            End Set
        End Property

        '前記以外のpdfファイル名
        Public Property ClaimFileName() As String
            Get
                ClaimFileName = m_strFile_Claim
            End Get
            Set(ByVal Value As String)
                m_strFile_Claim = Value
            End Set
        End Property

        '要約のpdfファイル名
        Public Property SummaryFileName() As String
            Get
                SummaryFileName = m_strFile_Summary
            End Get
            Set(ByVal Value As String)
                m_strFile_Summary = Value
            End Set
        End Property

        '図面のpdfファイル名 
        Public Property FigureFileName() As String
            Get
                FigureFileName = m_strFile_Figure
            End Get
            Set(ByVal Value As String)
                m_strFile_Figure = Value
            End Set
        End Property

        'DOC_BODY取得・設定(
        Public Property ApplicationBody() As String
            Get
                ' Every read asks GetDocBody with False, and every write goes to SetDocBody with
                ' True; the other three body properties follow the same pattern with their own
                ' type keys.
                Return GetDocBody("APPLICATION", False)
            End Get
            Set(ByVal Value As String)
                SetDocBody("APPLICATION", Value, True)
            End Set
        End Property

        Public Property SpecificationBody() As String
            Get
                Return GetDocBody("SPECIFICATION", False)
            End Get
            Set(ByVal Value As String)
                SetDocBody("SPECIFICATION", Value, True)
            End Set
        End Property

        Public Property ClaimBody() As String
            Get
                Return GetDocBody("CLAIM", False)
            End Get
            Set(ByVal Value As String)
                SetDocBody("CLAIM", Value, True)
            End Set
        End Property

        Public Property SummaryBody() As String
            Get
                Return GetDocBody("SUMMARY", False)
            End Get
            Set(ByVal Value As String)
                SetDocBody("SUMMARY", Value, True)
            End Set
        End Property

        '文書メモ
        Public Property htMemo() As Hashtable
            Get
                ' Returns the live Hashtable, so callers who add or remove memo entries change
                ' this object's memo directly.
                Return m_htDocMemo
            End Get
            Set(ByVal Value As Hashtable)
                ' Replaces the whole table reference; entries of the old table are not carried
                ' over.
                m_htDocMemo = Value
            End Set
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                [ReadOnly] = m_blnReadOnly
            End Get
            Set(ByVal Value As Boolean)
                m_blnReadOnly = Value
            End Set
        End Property

        '添付ファイル 
        Public ReadOnly Property FigureDataList() As List(Of DocDataImage)
            Get
                ' The live list is returned, so images added here by callers are also released by
                ' Dispose.
                FigureDataList = m_lstImgFigure
            End Get
        End Property

        Public ReadOnly Property ExistFigureImage() As Boolean
            Get
                ' True when at least one figure image passes RequiredImage; an empty list gives
                ' False.
                Return m_lstImgFigure.Exists(AddressOf RequiredImage)
            End Get
        End Property

        Public ReadOnly Property TableEtcDataList() As List(Of DocDataImage)
            Get
                TableEtcDataList = m_lstImgTableEtc
            End Get
        End Property

        Public Property IsModified() As Boolean
            Get
                ' Reports True when the local flag is set or when any DocInfo entry is modified;
                ' with no entries and the flag clear, it is False.
                If Not m_blnIsModified Then
                    If Not m_dicDocInfo.Where(Function(a As KeyValuePair(Of String, DocInfo)) a.Value.IsModified).Count > 0 Then
                        Return False
                    End If
                End If
                Return True
            End Get
            Set(ByVal value As Boolean)
                ' Setting True only marks the class flag; setting False also calls
                ' SetBodyToBeforeEdit on every DocInfo entry, so the entries no longer count as
                ' modified.
                m_blnIsModified = value
                If Not value Then
                    For Each strType As String In m_dicDocInfo.Keys
                        Dim di As DocInfo = m_dicDocInfo(strType)
                        di.SetBodyToBeforeEdit()
                    Next
                End If
            End Set
        End Property

        Public Property DocumentNo() As String
            Get
                Return m_strDocNo
            End Get
            Set(ByVal value As String)
                m_strDocNo = value
            End Set
        End Property

        Public Property LoadWarning() As DataCheck
            Get
                Return m_dtc
            End Get
            Set(ByVal value As DataCheck)
                m_dtc = value
            End Set
        End Property

        ''' <summary>
        ''' Each Exist*Doc check reads its body through the property getter, so GetDocBody runs on
        ''' every call.
        ''' </summary>
        Public ReadOnly Property ExistApplicationDoc() As Boolean
            Get
                Return Not IsBodyEmpty(ApplicationBody)
            End Get
        End Property

        Public ReadOnly Property ExistSpecificationDoc() As Boolean
            Get
                Return Not IsBodyEmpty(SpecificationBody)
            End Get
        End Property

        Public ReadOnly Property ExistClaimDoc() As Boolean
            Get
                Return Not IsBodyEmpty(ClaimBody)
            End Get
        End Property

        Public ReadOnly Property ExistSummaryDoc() As Boolean
            Get
                Return Not IsBodyEmpty(SummaryBody)
            End Get
        End Property

        Public ReadOnly Property ExistFigureDoc() As Boolean
            Get
                ' Gives the same result as ExistFigureImage, counting through LINQ instead of
                ' List.Exists.
                Return (From image In m_lstImgFigure Where RequiredImage(image)).Count > 0
            End Get
        End Property

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' OrElse stops at the first document found, so later bodies are not read; True is
                ' returned only when all five checks fail.
                If ExistApplicationDoc _
                    OrElse ExistSpecificationDoc _
                    OrElse ExistClaimDoc _
                    OrElse ExistSummaryDoc _
                    OrElse ExistFigureDoc Then
                    Return False
                End If

                Return True
            End Get
        End Property

        ''' <summary>
        ''' 出願時の名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OriginalPatentName() As Object
            Get
                ' The backing value is a String, but callers receive it typed as Object.
                Return m_strOriginalPatentName
            End Get
        End Property
        ''' <summary>
        ''' 「キャンセル」ボタンが押された場合、True
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Cancelled() As Boolean
            Get
                Return m_blnCancelled
            End Get
        End Property
        ''' <summary>
        ''' 明細書等の図面引用符号チェック結果
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FigureDocCheckResult() As FigureDocCheckForN
            Get
                Return m_fdc
            End Get
            Set(ByVal value As FigureDocCheckForN)
                m_fdc = value
            End Set
        End Property
#End Region

    End Class

#End Region

#Region "内部使用関数"

    ''' <summary>
    ''' Classifies a formula number after ConvNarrowChar: "12" gives Numeric, "III" gives UpperI,
    ''' "ii" gives Loweri, and "IV", "Ii" or "" give UnKnown, because each pattern needs one or more
    ''' characters of a single kind.
    ''' </summary>
    Private Shared Function GetFomulaNoType(ByVal strNo As String) As FOMULA_NO_TYPE
        Dim strWork As String = clsUtil_CW.ConvNarrowChar(strNo)

        ' Concatenating with "" turns a Nothing result into an empty string before Regex sees it.
        ' In .NET, \d also matches Unicode decimal digits, not only ASCII.
        If Regex.IsMatch("" & strWork, "^\d+$") Then
            Return FOMULA_NO_TYPE.Numeric
        ElseIf Regex.IsMatch("" & strWork, "^I+$") Then
            Return FOMULA_NO_TYPE.UpperI
        ElseIf Regex.IsMatch("" & strWork, "^i+$") Then
            Return FOMULA_NO_TYPE.Loweri
        End If

        Return FOMULA_NO_TYPE.UnKnown
    End Function

    ''' <summary>
    ''' Records that strChemSignOrg maps to strChemSign, creating the list on the first sign. Calls
    ''' ("A","x"), ("A","y"), ("A","x") leave A mapped to [x, y], and the caller's dictionary is
    ''' changed in place.
    ''' </summary>
    Private Shared Sub AddChemSymbolDic(ByVal dic As Dictionary(Of String, List(Of String)), ByVal strChemSign As String, ByVal strChemSignOrg As String)
        Dim lstSource As List(Of String)
        If dic.ContainsKey(strChemSign) Then
            lstSource = dic(strChemSign)
        Else
            lstSource = New List(Of String)
            dic.Add(strChemSign, lstSource)
        End If

        ' Duplicate original forms are skipped, so each list holds distinct strings in first-seen
        ' order.
        If Not lstSource.Contains(strChemSignOrg) Then
            lstSource.Add(strChemSignOrg)
        End If

    End Sub

    ''' <summary>
    ''' アルファベット単語か
    ''' </summary>
    ''' <param name="strText">チェック対象</param>
    ''' <returns>判定結果</returns>
    ''' <remarks></remarks>
    Private Shared Function IsEWord(ByVal strText As String) As Boolean
        ' Checks that every space-separated word is alphabetic in one of three casings; hyphens
        ' count as letters in every pattern.
        Dim strWork As String = clsUtil_CW.ConvNarrowChar(strText)
        ' Runs of whitespace are collapsed to single spaces before splitting, so tabs or double
        ' spaces do not create empty words.
        strWork = clsUtil_CW.TrimMultiLine(Regex.Replace("" & strWork, "\s+", " "))

        Dim strWordList() As String = Split(strWork, " ")
        For Each strWord As String In strWordList
            ' Each word must be all capitals, all lowercase, or one capital followed by lowercase.
            ' "Hello world" and "ABC" pass, while "McDonald" and "ABC-def" fail, and one failing
            ' word makes the result False.
            If Not Regex.IsMatch("" & strWord, "^([A-Z\-]+|[a-z\-]+|[A-Z][a-z\-]+)$") Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region


End Class

' Holds the data of one application: string fields for the document type, titles, numbers, fees,
' submit date and IPC, DataTables for the applicant, inventor, agent and priority parts, and a
' check result. The constructor that takes text runs SetInit and then GetApplicationItemData,
' passing the text and both flags through. The parameterless constructor only runs SetInit, so
' callers fill it through the writable properties. The type, titles, application number and check
' result have no setters, so only code inside the class changes them.
Imports Newtonsoft.Json

Partial Public Class clsPatStory_DocCommon_CW

#Region "クラス内列挙"
#End Region 'クラス内列挙


    '=========================================================
    ''' <summary> 
    ''' クラス:出願フィールドデータクラス
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    '=========================================================
    Partial Public Class ApplicationData

#Region "クラス内変数"

        ''' <summary>
        ''' Starts as None; it stays None unless code inside the class assigns it, because
        ''' TokuJitsuType has no setter.
        ''' </summary>
        Private m_typTokuJitsu As TOKU_JITSU_TYPE = TOKU_JITSU_TYPE.None  ' 区分(global.TOKUJITU_XXX)
        Private m_strDocTitle As String = ""          ' タイトル
        ''' <summary>
        ''' Kept apart from m_strDocTitle and read through TitleTmp, so the two titles can differ.
        ''' </summary>
        Private m_strDocTitleTMP As String = ""       ' 仮タイトル
        ''' <summary>
        ''' Every string field starts as an empty string, not Nothing, so callers reading it before
        ''' any parse get "".
        ''' </summary>
        Private m_strDocumentNo As String = ""
        Private m_strSeiriNo As String = ""
        Private m_strFeePaymentType As String = ""    ' 手数料納付区分
        Private m_strFeeAccountNo As String = ""
        Private m_strSubmitDate As String = ""        ' 提出日
        Private m_strIPC As String = ""               ' IPC
        Private m_strLetterNos As String = ""         ' @1013 
        Private m_strSpecialNote As String = ""       ' @0000
        Private m_strAppNo As String = ""

        ''' <summary>
        ''' Stays Nothing until code inside the class assigns it; CheckResult returns the field as
        ''' it is, so callers must allow for Nothing.
        ''' </summary>
        Private m_dtc As DataCheck = Nothing

#End Region 'クラス内変数

#Region "コンストラクタ"
        ''' <summary>
        ''' blnChkDoc is False when omitted; strText, blnExistFigure and blnChkDoc all go unchanged
        ''' to GetApplicationItemData.
        ''' </summary>
        Public Sub New(ByVal strText As String, ByVal blnExistFigure As Boolean, Optional ByVal blnChkDoc As Boolean = False)
            ' SetInit runs first, so its work is in place before GetApplicationItemData reads
            ' strText.
            SetInit()
            GetApplicationItemData(strText, blnExistFigure, blnChkDoc)
        End Sub

        ''' <summary>
        ''' Builds an instance from SetInit alone, with no text read; values come later through the
        ''' property setters.
        ''' </summary>
        Public Sub New()
            SetInit()
        End Sub
#End Region 'コンストラクタ


#Region "プロパティ"

#Region "プロパティ:特実区分(読取専用)"
        Public ReadOnly Property TokuJitsuType() As TOKU_JITSU_TYPE
            Get
                TokuJitsuType = m_typTokuJitsu
            End Get
        End Property
#End Region 'プロパティ:特実区分(読取専用)


#Region "プロパティ:書類タイトル(読取専用)"
        Public ReadOnly Property Title() As String
            Get
                Title = m_strDocTitle
            End Get
        End Property
#End Region 'プロパティ:書類タイトル(読取専用)

#Region "プロパティ:仮タイトル(読取専用)"
        Public ReadOnly Property TitleTmp() As String
            Get
                TitleTmp = m_strDocTitleTMP
            End Get
        End Property
#End Region 'プロパティ:仮タイトル(読取専用)

#Region "プロパティ:出願番号(読取専用)"
        ''' <summary>
        ''' Read-only like Title and TitleTmp, so an application number can't be assigned from
        ''' outside the class.
        ''' </summary>
        Public ReadOnly Property AppNo() As String
            Get
                AppNo = m_strAppNo
            End Get
        End Property
#End Region

#Region "プロパティ:書類整理番号"
        ''' <summary>
        ''' Plain pass-through property: the setter stores the value with no trimming or validation,
        ''' so empty strings and Nothing are kept as given.
        ''' </summary>
        Public Property DocumentNo() As String
            Get
                DocumentNo = m_strDocumentNo
            End Get
            Set(ByVal Value As String)
                m_strDocumentNo = Value
            End Set
        End Property
#End Region 'プロパティ:書類整理番号

#Region "プロパティ:整理番号"
        Public Property SeiriNo() As String
            Get
                SeiriNo = m_strSeiriNo
            End Get
            Set(ByVal Value As String)
                m_strSeiriNo = Value
            End Set
        End Property
#End Region

#Region "プロパティ:手数料納付区分"
        ' 手数料納付区分
        Public Property FeePaymentType() As String
            Get
                FeePaymentType = m_strFeePaymentType
            End Get
            Set(ByVal Value As String)
                m_strFeePaymentType = Value
            End Set
        End Property
#End Region 'プロパティ:手数料納付区分

#Region "プロパティ:予納台帳番号"
        Public Property FeeAccountNo() As String
            Get
                FeeAccountNo = m_strFeeAccountNo
            End Get
            Set(ByVal Value As String)
                m_strFeeAccountNo = Value
            End Set
        End Property
#End Region 'プロパティ:予納台帳番号

#Region "プロパティ:出願日"
        Public Property SubmitDate() As String
            Get
                SubmitDate = m_strSubmitDate
            End Get
            Set(ByVal Value As String)
                m_strSubmitDate = Value
            End Set
        End Property

#End Region 'プロパティ:出願日

#Region "プロパティ:IPC"
        Public Property IPC() As String
            Get
                IPC = m_strIPC
            End Get
            Set(ByVal Value As String)
                m_strIPC = Value
            End Set
        End Property
#End Region 'プロパティ:IPC

#Region "プロパティ:@1013"
        Public Property LetterNos() As String
            Get
                LetterNos = m_strLetterNos
            End Get
            Set(ByVal Value As String)
                m_strLetterNos = Value
            End Set
        End Property
#End Region 'プロパティ:@1013

#Region "プロパティ:@0000"
        ''' <summary>
        ''' Uses Return where the other getters assign to the property name; both hand back the
        ''' field the same way.
        ''' </summary>
        Public Property SpecialNote() As String
            Get
                Return m_strSpecialNote
            End Get
            Set(ByVal Value As String)
                m_strSpecialNote = Value
            End Set
        End Property
#End Region 'プロパティ:@0000

#Region "プロパティ:書誌－出願人情報部"
        ''' <summary>
        ''' The getter returns the DataTable held in the field, so rows a caller adds or removes
        ''' change this object's data; the setter replaces the reference, including with Nothing.
        ''' </summary>
        Public Property ApplicantInfoTable() As DataTable
            Get
                Return m_dtApplicantInfo
            End Get
            Set(ByVal Value As DataTable)
                m_dtApplicantInfo = Value
            End Set
        End Property
#End Region 'プロパティ:書誌－出願人情報部

#Region "プロパティ:書誌－発明者情報部"
        Public Property InventorInfoTable() As DataTable
            Get
                Return m_dtInventorInfo
            End Get
            Set(ByVal Value As DataTable)
                m_dtInventorInfo = Value
            End Set
        End Property
#End Region 'プロパティ:書誌－発明者情報部

#Region "プロパティ:書誌－代理人情報部"
        Public Property AgentInfoTable() As DataTable
            Get
                Return m_dtAgentInfo
            End Get
            Set(ByVal Value As DataTable)
                m_dtAgentInfo = Value
            End Set
        End Property
#End Region 'プロパティ:書誌－代理人情報部

#Region "プロパティ:書誌－優先権情報部"
        ''' <summary>
        ''' PriorityTable and Priority_ParisTable are separate fields, so filling one leaves the
        ''' other as it was.
        ''' </summary>
        Public Property PriorityTable() As DataTable
            Get
                Return m_dtPriority
            End Get
            Set(ByVal Value As DataTable)
                m_dtPriority = Value
            End Set
        End Property
#End Region 'プロパティ:書誌－優先権情報部

#Region "プロパティ:書誌－優先権パリ情報部"
        Public Property Priority_ParisTable() As DataTable
            Get
                Return m_dtPriority_Paris
            End Get
            Set(ByVal Value As DataTable)
                m_dtPriority_Paris = Value
            End Set
        End Property

#End Region 'プロパティ:書誌－優先権パリ情報部

#Region "プロパティ:チェック結果(読取専用)"
        ''' <summary>
        ''' Returns the same DataCheck object each time it is read, not a new one, so changes made
        ''' to it through one reference show through every other.
        ''' </summary>
        Public ReadOnly Property CheckResult() As DataCheck
            Get
                Return m_dtc
            End Get
        End Property
#End Region 'プロパティ:チェック結果(読取専用)

#End Region 'プロパティ


    End Class
End Class

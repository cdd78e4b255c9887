' Holds a loaded document set: a shared helper tests whether text is made up only of Latin-letter
' words, and the nested DocData class keeps per-document file names, bodies, memos, figure and
' table image lists, and edit state. Both constructors pass all their arguments to CreateData, so
' loading happens during construction. The body properties read and write through GetDocBody and
' SetDocBody, keyed by document kind. The existence checks are derived from those bodies and from
' the image lists. IsModified combines the class's own flag with the entries in m_dicDocInfo, and
' Dispose releases both image lists once.
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports Newtonsoft.Json.Linq

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' Returns True only when every space-separated token matches one of three letter-case shapes,
    ''' with hyphens allowed: all capitals, all lower case, or one capital followed by lower case.
    ''' For example, "Heat-Sink MODULE" passes, while "iPhone" and "ABC1" fail.
    ''' </summary>
    Private Shared Function IsEWord(strText As String) As Boolean
        Dim astrWords() As String
        ' The text first goes through clsUtil_CW.ConvNarrowChar, so the ASCII-only patterns below
        ' test its output rather than the raw input.
        Dim strWork As String = clsUtil_CW.ConvNarrowChar(strText)
        ' Prefixing "" turns a Nothing result into an empty string before the regex runs, and
        ' collapsing whitespace runs to one space means Split yields one token per word.
        strWork = clsUtil_CW.TrimMultiLine(Regex.Replace("" & strWork, "\s+", " "))
        astrWords = Split(strWork, " ")
        For Each strWord As String In astrWords
            ' A single failing token ends the scan at once with False; digits, apostrophes or a
            ' lower-case letter followed by a capital all cause a mismatch.
            If Not Regex.IsMatch("" & strWord, "^([A-Z\-]+|[a-z\-]+|[A-Z][a-z\-]+)$") Then Return False
        Next
        Return True
    End Function

#Region "Class DocData"
    Partial Public Class DocData
        Implements IDisposable
        ''' <summary>
        ''' Major and minor parts of the data file format version, 5.1, that this class treats as
        ''' current.
        ''' </summary>
        Private Const PAT_STORY_DATA_FILE_FORMAT_CURRENT_VERSION_MAJOR As Integer = 5
        Private Const PAT_STORY_DATA_FILE_FORMAT_CURRENT_VERSION_MINOR As Integer = 1

        ''' <summary>XMLファイルのファイル名</summary>
        Private Const PAT_STORY_DATA_URI As String = "PatStory.xml"

        ''' <summary>データセット名</summary>
        Private Const DATASET_NAME As String = "PatStoryData"

        ''' <summary>図サインテーブルのテーブル名</summary>
        Private Const TABLE_FIGURE_SIGN_AREAS As String = "FIGURE_SIGN_AREAS"

        ''' <summary>表などのテキスト範囲テーブルのテーブル名</summary>
        Private Const TABLE_TABLE_ETC_TEXT_AREAS As String = "TABLE_ETC_TEXT_AREAS"

        ''' <summary>書類ボディテーブルのテーブル名</summary>
        Private Const TABLE_DOC_BODY As String = "DOC_BODY"

        ''' <summary>サイン列名</summary>
        Private Const KEY_SIGN As String = "SIGN"

        ''' <summary>X座標列名</summary>
        Private Const KEY_X As String = "X"

        ''' <summary>Y座標列名</summary>
        Private Const KEY_Y As String = "Y"

        ''' <summary>幅列名</summary>
        Private Const KEY_WIDTH As String = "WIDTH"

        ''' <summary>高さ列名</summary>
        Private Const KEY_HEIGHT As String = "HEIGHT"

        ''' <summary>仮数列名</summary>
        Private Const KEY_EXPONENT As String = "EXPONENT"

        ''' <summary>単位列名</summary>
        Private Const KEY_UNIT As String = "UNIT"

        ''' <summary>
        ''' Column name for keyword entries; KEY_EXCEPTWORD below names the matching excluded-word
        ''' column.
        ''' </summary>
        Private Const KEY_KEYWORD As String = "KEYWORD"

        Private Const KEY_EXCEPTWORD As String = "EXCEPTWORD"

        ''' <summary>
        ''' Column names for the same-paragraph settings, one for columns and one for rows.
        ''' </summary>
        Private Const KEY_SAME_PARA_ON_COL As String = "SAME_PARA_ON_COL"
        Private Const KEY_SAME_PARA_ON_ROW As String = "SAME_PARA_ON_ROW"

        Private Const KEY_TARGET_IDX As String = "TARGET_IDX"

        ''' <summary>表示角度列名</summary>
        Private Const KEY_DISPLAY_ANGLE As String = "DISPLAY_ANGLE"

        ''' <summary>ドキュメントに記載の角度列名</summary>
        Private Const KEY_DOC_ANGLE As String = "DOC_ANGLE"

        ''' <summary>
        ''' Column names for check permissions, image format and luminance cut-off; like the other
        ''' KEY_ constants, these are plain strings that must match the stored column names exactly.
        ''' </summary>
        Private Const KEY_ALLOW_CHECK_SIGN As String = "ALLOW_CHECK_SIGN"
        Private Const KEY_ALLOW_CHECK_TEXT As String = "ALLOW_CHECK_TEXT"
        Private Const KEY_IMAGE_FORMAT As String = "IMAGE_FORMAT"
        Private Const KEY_LUMINANCE_CUT_OFF As String = "LUMINANCE_CUT_OFF"

        ''' <summary>
        ''' Exposed only through the read-only PSFileName, so it can be changed from inside the
        ''' class only.
        ''' </summary>
        Private m_strPSFileName As String = ""

        ''' <summary>
        ''' One file name per document kind; the public properties store any value given, without
        ''' checks.
        ''' </summary>
        Private m_strFile_Application As String = ""
        Private m_strFile_Specification As String = ""
        Private m_strFile_Claim As String = ""
        Private m_strFile_Summary As String = ""
        Private m_strFile_Figure As String = ""

        ''' <summary>
        ''' Working tables, one per category of bibliographic and document data; they are not
        ''' created here and start as Nothing.
        ''' </summary>
        Private m_dtPatentInfo_Work As DataTable
        Private m_dtApplicantInfo_Work As DataTable
        Private m_dtInventorInfo_Work As DataTable
        Private m_dtAgentInfo_Work As DataTable
        Private m_dtPriority_Work As DataTable
        Private m_dtPriority_Paris_Work As DataTable
        Private m_dtCommonDoc_Work As DataTable
        Private m_dtFigure_Work As DataTable
        Private m_dtTableEtc_Work As DataTable
        Private m_dtMemo_Work As DataTable

        ''' <summary>データモデルが変更されたか否かを表すフラグ</summary>
        Private m_blnIsModified As Boolean = False

        ''' <summary>読み込んだパトストデータの作成バージョン</summary>
        Private m_verCurrentPSData As Version

        ' === DocData メンバー変数 ===

        ''' <summary>各種文書メモ</summary>
        Private m_htDocMemo As New Hashtable

        Private m_blnConvErr As Boolean = False

        ''' <summary>文書を読み込み専用とするか否か</summary>
        Private m_blnReadOnly As Boolean = False


        ' === ファイル別書類データ ===


        Private m_lstImgFigure As New List(Of DocDataImage)

        ''' <summary>
        ''' Images for tables and similar items; they are kept apart from the figure images but are
        ''' released together with them in Dispose.
        ''' </summary>
        Private m_lstImgTableEtc As New List(Of DocDataImage)

        ' パトストに記載する文書番号
        Private m_strDocNo As String = ""
        ' pctの場合true
        Private m_blnIsPCT As Boolean = False

        ' 読み込み時のワーニング情報
        Private m_dtc As DataCheck = Nothing

        Private m_blnCancelled As Boolean = False

        Private m_blnIsTokkyo As Boolean = True
        ' 特許の場合true

        Private m_strOriginalPatentName As String = "" ' 特許名

        ''' <summary>
        ''' Per-document state keyed by document kind; IsModified scans every value, and clearing
        ''' IsModified resets each one.
        ''' </summary>
        Private m_dicDocInfo As New Dictionary(Of String, DocInfo)

        ''' <summary>
        ''' Lets Dispose run its release work only once.
        ''' </summary>
        Private m_blnDisposed As Boolean = False

        Private m_fdc As FigureDocCheckForN = Nothing

        ''' <summary>
        ''' Set only by the first constructor; an object built with the second constructor keeps
        ''' Nothing here.
        ''' </summary>
        Private m_frmOwner As Form = Nothing

        ''' <summary>
        ''' Stores the owner form before loading, so that CreateData can already see it.
        ''' </summary>
        Public Sub New(frmOwner As Form, Optional strFile As String = "", Optional blnShowConvMsg As Boolean = True, Optional blnReqImage As Boolean = True, Optional blnCheckDoc As Boolean = True, Optional blnIsGrayScale As Boolean = False, Optional blnKeepAttrTag As Boolean = False, Optional blnCheckFigImgID As Boolean = False)
            m_frmOwner = frmOwner
            CreateData(strFile, blnShowConvMsg, blnReqImage, blnCheckDoc, blnIsGrayScale, blnKeepAttrTag, blnCheckFigImgID)
        End Sub

        ''' <summary>
        ''' The same as the constructor above but without an owner form.
        ''' </summary>
        Public Sub New(Optional strFile As String = "", Optional blnShowConvMsg As Boolean = True, Optional blnReqImage As Boolean = True, Optional blnCheckDoc As Boolean = True, Optional blnIsGrayScale As Boolean = False, Optional blnKeepAttrTag As Boolean = False, Optional blnCheckFigImgID As Boolean = False)
            CreateData(strFile, blnShowConvMsg, blnReqImage, blnCheckDoc, blnIsGrayScale, blnKeepAttrTag, blnCheckFigImgID)
        End Sub

#Region "テーブル"
#End Region ' テーブルへのアクセスを担うプロパティ

#Region "パス"
        ' PSファイル名
        Public ReadOnly Property PSFileName As String
            Get
                Return m_strPSFileName
            End Get
        End Property

        '' 各々の書類ファイル名
        Public Property ApplicationFileName As String
            Get
                Return m_strFile_Application
            End Get
            Set(value As String)
                m_strFile_Application = value
            End Set
        End Property

        Public Property SpecificationFileName As String
            Get
                Return m_strFile_Specification
            End Get
            Set(value As String)
                m_strFile_Specification = value
            End Set
        End Property

        Public Property ClaimFileName As String
            Get
                Return m_strFile_Claim
            End Get
            Set(value As String)
                m_strFile_Claim = value
            End Set
        End Property

        Public Property SummaryFileName As String
            Get
                Return m_strFile_Summary
            End Get
            Set(value As String)
                m_strFile_Summary = value
            End Set
        End Property

        Public Property FigureFileName As String
            Get
                Return m_strFile_Figure
            End Get
            Set(value As String)
                m_strFile_Figure = value
            End Set
        End Property

#End Region '' パスに対するプロパティ

#Region "ドキュメント"
        '' ◎ボディへのプロパティ
        Public Property ApplicationBody As String
            Get
                ' Getter and setter differ only in the Boolean they pass: False on read and True
                ' on write. The key string must be the same in both calls, or the two will address
                ' different bodies.
                Return GetDocBody("APPLICATION", False)
            End Get
            Set(value As String)
                SetDocBody("APPLICATION", value, True)
            End Set
        End Property

        Public Property SpecificationBody As String
            Get
                Return GetDocBody("SPECIFICATION", False)
            End Get
            Set(value As String)
                SetDocBody("SPECIFICATION", value, True)
            End Set
        End Property

        Public Property ClaimBody As String
            Get
                Return GetDocBody("CLAIM", False)
            End Get
            Set(value As String)
                SetDocBody("CLAIM", value, True)
            End Set
        End Property

        Public Property SummaryBody As String
            Get
                Return GetDocBody("SUMMARY", False)
            End Get
            Set(value As String)
                SetDocBody("SUMMARY", value, True)
            End Set
        End Property

#End Region '' ドキュメントへのプロパティ

#Region "メモ"

        '' 各種文書のメモを格納するHashtable
        Public Property htMemo As Hashtable
            Get
                ' Returns the live table, so edits made by callers change this object's memos
                ' directly. The setter replaces the table outright.
                Return m_htDocMemo
            End Get
            Set(value As Hashtable)
                m_htDocMemo = value
            End Set
        End Property

#End Region '' 各種文書のメモに対するプロパティ

#Region "その他のプロパティ"
        '' 読み込み専用プロパティ
        Public Property [ReadOnly] As Boolean
            Get
                Return m_blnReadOnly
            End Get
            Set(blnValue As Boolean)
                m_blnReadOnly = blnValue
            End Set
        End Property

        '' 図面データリスト 2012.06.18
        Public ReadOnly Property FigureDataList As List(Of DocDataImage)
            Get
                ' Returns the internal list itself, so items that callers add or remove are
                ' exactly the ones Dispose will later release.
                Return m_lstImgFigure
            End Get
        End Property

        Public ReadOnly Property ExistFigureImage As Boolean
            Get
                ' True as soon as one entry reports ExistImage; it gives the same result as
                ' ExistFigureDoc.
                Return m_lstImgFigure.Exists(
                    Function(dat As DocDataImage)
                        Return dat.ExistImage
                    End Function)
            End Get
        End Property

        '' 表などデータリスト 2012.06.27
        Public ReadOnly Property TableEtcDataList As List(Of DocDataImage)
            Get
                Return m_lstImgTableEtc
            End Get
        End Property

        '' データの更新状態を表す
        Public Property IsModified As Boolean
            Get
                ' どれかの書類ファイルのボディに変更があればTrue 
                ' メモの変更は全てm_blnIsModifiedで処理済み
                If m_blnIsModified Then Return True

                ' Counts every document entry whose own IsModified is True; a single such entry
                ' makes the whole set modified, even when m_blnIsModified is False.
                If m_dicDocInfo.
                        Where(Function(x) x.Value.IsModified = True).
                        Count > 0 Then Return True

                Return False
            End Get
            Set(value As Boolean)
                m_blnIsModified = value

                ' Because the getter also consults each entry, clearing only m_blnIsModified would
                ' not be enough, so every entry also gets SetBodyToBeforeEdit. Setting True
                ' changes only the class flag and leaves the entries untouched.
                If value = False Then
                    For Each strKey As String In m_dicDocInfo.Keys
                        Dim docInfo = m_dicDocInfo.Item(strKey)

                        docInfo.SetBodyToBeforeEdit()
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' 書類番号(タイトルページに記載する番号)を取得・設定します
        ''' </summary>
        Public Property DocumentNo As String
            Get
                Return m_strDocNo
            End Get

            Set(value As String)
                m_strDocNo = value
            End Set
        End Property

        ' 外部からのアクセス用
        Public Property LoadWarning As DataCheck
            Get
                ' Warnings collected during loading; this can be Nothing, and callers may replace
                ' it.
                Return m_dtc
            End Get
            Set(value As DataCheck)
                m_dtc = value
            End Set
        End Property


        Public ReadOnly Property ExistApplicationDoc As Boolean
            Get
                ' Each call fetches the body again through GetDocBody before IsBodyEmpty tests it;
                ' nothing is cached.
                Return Not IsBodyEmpty(ApplicationBody)
            End Get
        End Property
        '' 2011/08/26作成
        Public ReadOnly Property ExistSpecificationDoc As Boolean
            Get
                Return Not IsBodyEmpty(SpecificationBody)
            End Get
        End Property
        '' 2011/08/26作成
        Public ReadOnly Property ExistClaimDoc As Boolean
            Get
                Return Not IsBodyEmpty(ClaimBody)
            End Get
        End Property
        '' 2011/08/26作成
        Public ReadOnly Property ExistSummaryDoc As Boolean
            Get
                Return Not IsBodyEmpty(SummaryBody)
            End Get
        End Property
        '' 2011/09/16作成
        Public ReadOnly Property ExistFigureDoc As Boolean
            Get
                ' True when at least one figure entry has an image; an empty list gives False.
                Return m_lstImgFigure.Where(Function(x) x.ExistImage).Count > 0
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' True only when none of the five checks holds. OrElse stops at the first document
                ' found, so the remaining bodies are not fetched.
                Return Not (Me.ExistApplicationDoc OrElse Me.ExistSpecificationDoc OrElse
                            Me.ExistClaimDoc OrElse Me.ExistSummaryDoc OrElse Me.ExistFigureDoc)
            End Get
        End Property

        ''' <summary>
        ''' Declared without As, so the property's type is Object, although it always returns the
        ''' string field.
        ''' </summary>
        Public ReadOnly Property OriginalPatentName
            Get
                Return m_strOriginalPatentName
            End Get
        End Property

#End Region '' その他のプロパティ

#Region "IDisposable Support"

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.m_blnDisposed Then
                If disposing Then
                    ' Images are released only on an explicit dispose; a finalizer-style call with
                    ' disposing False just marks the object as disposed.
                    DisposeImage(m_lstImgFigure)
                    DisposeImage(m_lstImgTableEtc)
                End If
                ' Set in both paths, so any later Dispose call does nothing.
                Me.m_blnDisposed = True
            End If
        End Sub

#End Region

    End Class
#End Region ' Class DocData 

End Class

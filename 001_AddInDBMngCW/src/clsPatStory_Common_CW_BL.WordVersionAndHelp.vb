' Works out which Word file formats the program can offer by asking the running or newly started
' Word for its version over COM, and turns that into file-dialog filters and an extension check.
' The filter functions and IsAvailableWordFileExt go through AvailableWordExtension, which calls
' GetWordVersion. GetWordVersion stores its result in the shared m_verWord, so only the first call
' in the process touches Word; later calls reuse the cached value. The file also builds product
' display names from app IDs and opens the help file that belongs to the running assembly. The
' ID-based ShowHelp overload turns an ID into a topic name and passes it to the path-based
' overload. GetdtVersion builds a one-row version table.
Imports System.Data.OleDb
Imports System.IO
Imports System.Web

Partial Public Class clsPatStory_Common_CW_BL

  ''' <summary>
  ''' Word Version
  ''' </summary>
  ''' <remarks></remarks>
  Private Shared m_verWord As System.Version = Nothing

#Region "パスストーリークラスタ対応"
  ''' <summary>
  ''' Word対応ファイル拡張子チェック
  ''' </summary>
  ''' <param name="blnIsAddIn">True:アドイン向け　False:単体,web向け</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function AvailableWordExtension(Optional ByVal blnIsAddIn As Boolean = False) As AVAILABLE_WORD_FILE_EXT
    ' The add-in path returns Docx without asking Word, so it never starts Word. Only the
    ' standalone/web path pays the cost of GetWordVersion.
    If blnIsAddIn = True Then
      'アドイン向け
      Return AVAILABLE_WORD_FILE_EXT.Docx
    Else
      '単体,web向け
      Dim verWord As System.Version = GetWordVersion()
      ' System.Version compares major first and then minor. If the first threshold is not met, 9.0
      ' or higher gives Doc and 8.x gives None. The 0.0 fallback from GetWordVersion is also below
      ' 9.0, so it can never reach the Doc branch.
      If verWord >= New Version(DEFAULT_FONT_SIZE, 0) Then
        'Word2010以降
        Return AVAILABLE_WORD_FILE_EXT.Docx
      ElseIf verWord >= New Version(9, 0) Then
        'Word2000～Word2007
        Return AVAILABLE_WORD_FILE_EXT.Doc
      Else
        'Word2000より前
        Return AVAILABLE_WORD_FILE_EXT.None
      End If
    End If
  End Function

  ''' <summary>
  ''' Wordバージョン取得
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetWordVersion() As System.Version

    ' m_verWord is Nothing only until the first call ends, whether it succeeds or falls back.
    ' After that Word is never queried again in this process, even if Word is later installed or
    ' upgraded.
    If m_verWord Is Nothing Then
      Dim icnt As Integer = 0
      ' Each pass is one attempt. The loop leaves only through Exit While, either after a version
      ' is parsed or after the retry limit.
      While True

        Dim objApp As Object = Nothing
        Dim objApps As Object = Nothing
        Dim objAppA As Object = Nothing
        Dim blnAppIsSelf As Boolean = False
        Dim strVer As String = ""
        Try
          Try
            ' GetObject with no path attaches to a Word instance that is already running and
            ' throws if there is none. The Catch then starts a new instance, and blnAppIsSelf
            ' marks it for Quit in Finally.
            objApp = GetObject(, "Word.Application")
          Catch ex As System.Exception
            'ワード未起動なら起動、警告メッセージを抑止、終了時に自動でEXE閉じる
            objApp = CreateObject("Word.Application")
            blnAppIsSelf = True
          End Try
          objApp.DisplayAlerts = False 'アドイン連打時にタイミングよっては「システムはビジー状態です」とエラーになるのを回避する対策
          ' Version is read late-bound. A failure here, including from an automation server that
          ' is not Word, is caught by the outer Catch and counts as a retry.
          objAppA = objApp.Version
          strVer = objAppA.ToString()
          ' New Version(String) needs at least "major.minor" numeric parts. A Version string in
          ' any other form throws and is retried like a COM failure.
          m_verWord = New System.Version(strVer)
          Exit While
        Catch ex As System.Exception
          ' The retry count goes into the log so repeated failures can be traced. The one-second
          ' sleep gives a busy Word time to answer.
          clsLog_CW.WriteLog("clsPatStoryCommon_BL.GetWordVersion", clsLog_CW.ERR_LEVEL.ERR, ex.ToString & vbCrLf & "Retry:" & icnt.ToString)
          System.Threading.Thread.Sleep(1000)
          icnt = icnt + 1
          ' icnt goes up after each failure, so the sixth failure makes it 6 and ends the loop.
          ' That means at most six attempts and about six seconds of sleeping before the version
          ' becomes 0.0.
          If icnt > 5 Then
            m_verWord = New System.Version(0, 0)
            Exit While
          End If
        Finally
          ' Finally runs on every pass, including the successful one that leaves through Exit
          ' While. If both GetObject and CreateObject failed, objApp is Nothing and there is
          ' nothing to clean up.
          If Not objApp Is Nothing Then
            clsUtil_CW.MRComObject(objAppA)
            If blnAppIsSelf = True Then
              'ワード自身が起動したものは消す
              Try
                ' Only an instance this method started is shut down. A Word the user already had
                ' open stays running.
                objApp.Quit()
              Catch ex As System.Exception
                'quitメソッドの存在しないOpenOfficeの場合ここに来る（一応ファイルは閉じる）
                blnAppIsSelf = False
              End Try
            End If
            ' This branch covers an instance that was already running and one whose Quit threw. In
            ' both cases the object is still alive, so the DisplayAlerts value set to False above
            ' is put back.
            If blnAppIsSelf = False Then
              '起動前にワードが起動していた場合、警告メッセージ抑止を解除してあげる
              objApp.DisplayAlerts = True
            End If
            ' The Application COM reference is released last, after every call that needs it,
            ' including the DisplayAlerts reset.
            clsUtil_CW.MRComObject(objApp)
          End If
        End Try
      End While
    End If
    Return m_verWord
  End Function

  ''' <summary>
  ''' 対応ファイル拡張子か
  ''' </summary>
  ''' <param name="strExt"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function IsAvailableWordFileExt(strExt As String) As Boolean
    ' The add-in flag is not passed, so this check always goes through GetWordVersion. On the
    ' first call in the process that can start Word.
    Dim aveExt As clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT = clsPatStory_Common_CW_BL.AvailableWordExtension()
    ' LCase makes the match case-insensitive, so ".DOCX" and ".docx" are treated alike. Any other
    ' extension, including an empty one, falls to Case Else and returns False.
    Select Case LCase(strExt)
      Case LCase(".docx"), LCase(".docm")
        If aveExt = clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Docx Then
          Return True
        Else
          Return False
        End If
      ' A Word new enough for Docx also accepts .doc, so the formats build on each other: None
      ' accepts nothing, Doc accepts .doc, and Docx accepts .doc, .docx and .docm.
      Case LCase(".doc")
        If aveExt = clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Doc Or aveExt = clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Docx Then
          Return True
        Else
          Return False
        End If
      Case Else
        Return False
    End Select
  End Function
#End Region
#Region "パスストーリーデータを洗い替え_テキストインポートのファイルダイアログのフィルタ(画像静止取り込み設定))"
  ''' <summary>
  ''' Wordバージョンによるパスストーリーデータを洗い替え_テキストインポートのファイルダイアログのフィルタ
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetFileDialogFilter_PatStoryData_AllowText(Optional ByVal blnIsAddIn As Boolean = False) As String
    ' Only this filter function passes blnIsAddIn through. Case Else covers
    ' AVAILABLE_WORD_FILE_EXT.None, which uses the filter without a Word format.
    Select Case AvailableWordExtension(blnIsAddIn)
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Docx
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOCX1
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Doc
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOC1
      Case Else
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT1
    End Select
  End Function

  ''' <summary>
  ''' Wordバージョンによるパスストーリーデータを洗い替え_写真つきインポート・エクスポート_文字列エクスポートのファイルダイアログのフィルタ
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetFileDialogFilter_PatStoryData_WithImage() As String
    ' No add-in flag is passed here, so the filter always follows the detected Word version.
    Select Case AvailableWordExtension()
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Docx
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOCX
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Doc
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOC
      Case Else
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE
    End Select
  End Function
#End Region
#Region "分析時の洗い替え_テキストインポートのファイルダイアログのフィルタ"
  ''' <summary>
  ''' Wordバージョンによる分析時の洗い替え_テキストインポートのファイルダイアログのフィルタ
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetFileDialogFilter_AnalyzeData_AllowText() As String
    Select Case AvailableWordExtension()
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Docx
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOCX
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Doc
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOC
      Case Else
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT
    End Select
  End Function
#End Region
#Region "Wordバージョンによるテキストデータファイルダイアログのフィルタ"
  ''' <summary>
  ''' Wordバージョンによるテキストデータファイルダイアログのフィルタ
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetFileDialogFilter_TextData() As String
    Select Case AvailableWordExtension()
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Docx
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_TEXT_DOCX_DATA
      Case clsPatStory_Common_CW_BL.AVAILABLE_WORD_FILE_EXT.Doc
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_TEXT_DOC_DATA
      Case Else
        Return clsPatStory_Common_CW_BL.FILE_DIALOG_FILTER_TEXT_DATA
    End Select
  End Function
#End Region
#Region "ヘルプ"
  ''' <summary>
  ''' 製品名の取得
  ''' </summary>
  ''' <param name="strAppID"></param>
  ''' <param name="blnShowCorporate">True:『パスストーリー』トレーニングシミュレータ（会社名つき）　False:パスストーリー　Ｒ</param>
  ''' <param name="blnShowAppType">True:『パスストーリー』スタンダードＲ　and so on</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function GetPatStoryAppName(Optional ByVal strAppID As String = "", Optional ByVal blnShowCorporate As Boolean = False, Optional ByVal blnShowAppType As Boolean = True) As String
    Dim strHeadSeriesName As String = ""
    Dim strAppTypeName As String = ""
    'シリーズ名
    strHeadSeriesName = GetPatStorySeriesName(strAppID)
    ' GetPatStorySeriesName always returns text that starts with the 『PATSTORY』 prefix, so this
    ' string is not empty. For example, an empty strAppID with the defaults gives
    ' "『PATSTORY』【スタンダード】".
    If strHeadSeriesName <> "" Then
      If blnShowAppType Then
        'シリーズ名に続いて、アプリの種類の名前を表示する
        strAppTypeName = GetPatStoryAppTypeName(strAppID)
        ' GetPatStoryAppTypeName always wraps its result in 【】, so when blnShowAppType is True the
        ' type name is always added.
        If strAppTypeName <> "" Then
          strHeadSeriesName = strHeadSeriesName & strAppTypeName
        End If
      End If
    End If
    If blnShowCorporate = True Then

    End If

    Return strHeadSeriesName
  End Function

  ''' <summary>
  ''' パスストーリーシリーズ名の取得
  ''' </summary>
  ''' <param name="strAppID"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetPatStorySeriesName(strAppID As String) As String
    Dim strHeadSeriesName As String = ""
    ' The cases are tried in order, and the first list that contains the ID decides the series. An
    ' ID that is in no list leaves the series part empty.
    Select Case strAppID
      Case APP_ID_APP_CHK, APP_ID_ACS, APP_ID_ACT, APP_ID_ACST, APP_ID_ACR, APP_ID_ACRS, _
           APP_ID_ACRT, APP_ID_ACKRS, APP_ID_ACRST, APP_ID_ACSW, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW
        'チェック・アプローチ
        strHeadSeriesName = SERIES_NAME_APP_CHK
      Case APP_ID_APP, APP_ID_L_A, APP_ID_L_B, APP_ID_L_R, APP_ID_L_AR, APP_ID_L_BR, APP_ID_P_R, APP_ID_L_AW, APP_ID_P_W
        'アプローチ(新しいスタンダード以前)
        strHeadSeriesName = SERIES_NAME_APP
      Case APP_ID_CHK, APP_ID_L_C, APP_ID_L_G, APP_ID_L_CG, APP_ID_L_CS, APP_ID_L_GS, APP_ID_L_CGS, APP_ID_L_CRS, _
        APP_ID_L_S, APP_ID_L_T, APP_ID_L_ST, APP_ID_S_C, APP_ID_P_S, APP_ID_P_T, APP_ID_P_ST, APP_ID_P_KST, _
        APP_ID_P_AS, APP_ID_P_RS, APP_ID_CHK_P_R, APP_ID_CHK_P_W, APP_ID_P_SW, _
        APP_ID_L_CT, APP_ID_L_CS, APP_ID_L_CK, APP_ID_P_K, APP_ID_P_KS, APP_ID_L_CKS, APP_ID_L_K
        'チェック(新しいスタンダード以前)
        strHeadSeriesName = SERIES_NAME_CHK
      Case APP_ID_RES, APP_ID_L_P, APP_ID_P_U
        '評価コード評定(スタンダード版、プラスW版)
        strHeadSeriesName = SERIES_NAME_RES
      Case APP_ID_ANA, APP_ID_L_U, APP_ID_L_MU, APP_ID_L_UV, APP_ID_L_MUV, APP_ID_P_M, APP_ID_P_V, APP_ID_P_MV
        '評価コード分析(スタンダード版、プラスW版)
        strHeadSeriesName = SERIES_NAME_ANA
    End Select
    ' The prefix is added even when no case matched, so an unknown ID gives just "『PATSTORY』".
    Return "『PATSTORY』" & strHeadSeriesName

  End Function

  ''' <summary>
  ''' アプリ名の取得
  ''' </summary>
  ''' <param name="strAppID"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetPatStoryAppTypeName(strAppID As String, Optional ByVal blnShowCorporate As Boolean = False) As String
    Dim strName As String
    ' Several IDs map to the same literal "Plus …" text instead of a named constant. Any ID that
    ' is not listed, including an empty one, falls back to "スタンダード".
    Select Case strAppID
      Case APP_ID_L_A
        strName = APP_NAME_L_A
      Case APP_ID_L_B
        strName = APP_NAME_L_B
      Case APP_ID_L_R
        strName = APP_NAME_L_R
      Case APP_ID_L_AR
        strName = APP_NAME_L_AR
      Case APP_ID_L_AW
        strName = APP_NAME_L_AW
      Case APP_ID_L_BR
        strName = APP_NAME_L_BR
      Case APP_ID_P_R
        strName = "Plus Ｒ"
      Case APP_ID_P_W
        strName = "Plus Ｗ"
      Case APP_ID_CHK_P_R
        strName = "Plus Ｒ"
      Case APP_ID_L_C
        strName = APP_NAME_L_C
      Case APP_ID_L_G
        strName = APP_NAME_L_G
      Case APP_ID_L_S
        strName = APP_NAME_L_S
      Case APP_ID_L_T
        strName = APP_NAME_L_T
      Case APP_ID_L_K
        strName = APP_NAME_L_K
      Case APP_ID_L_ST
        strName = APP_NAME_L_ST
      Case APP_ID_P_K
        strName = APP_NAME_P_K
      Case APP_ID_P_S
        strName = "Plus Ｓ"
      Case APP_ID_P_T
        strName = "Plus Ｔ"
      Case APP_ID_P_ST
        strName = "Plus ＳＴ"
      Case APP_ID_P_KST
        strName = "Plus ＫＳＴ"
      Case APP_ID_P_AS
        strName = APP_NAME_P_AS
      Case APP_ID_P_KS
        strName = APP_NAME_P_KS
      Case APP_ID_P_RS
        strName = "Plus ＲＳ"
      Case APP_ID_CHK_P_W
        strName = "Plus Ｗ"
      Case APP_ID_P_SW
        strName = "Plus ＳＷ"
      Case APP_ID_ACS
        strName = "Plus Ｓ"
      Case APP_ID_ACT
        strName = "Plus Ｔ"
      Case APP_ID_ACST
        strName = "Plus ＳＴ"
      Case APP_ID_ACR
        strName = "Plus Ｒ"
      Case APP_ID_ACRS
        strName = "Plus ＲＳ"
      Case APP_ID_ACRT
        strName = APP_NAME_ACRT
      Case APP_ID_ACSW
        strName = "Plus ＳＷ"
      Case APP_ID_ACKRS
        strName = APP_NAME_ACKRS
      Case APP_ID_ACRST
        strName = APP_NAME_ACRST
      Case APP_ID_ACKST
        strName = "Plus ＫＳＴ"
      Case APP_ID_ACKRST
        strName = APP_NAME_ACKRST
      Case APP_ID_ACKRSTW
        strName = APP_NAME_ACKRSTW
      Case APP_ID_L_P
        strName = APP_NAME_L_P
      Case APP_ID_L_U
        strName = APP_NAME_L_U
      Case APP_ID_L_M
        strName = APP_NAME_L_M
      Case APP_ID_L_V
        strName = APP_NAME_L_V
      Case APP_ID_L_CG
        strName = APP_NAME_L_CG
      Case APP_ID_L_CS
        strName = APP_NAME_L_CS
      Case APP_ID_L_GS
        strName = APP_NAME_L_GS
      Case APP_ID_L_CK
        strName = APP_NAME_L_CK
      Case APP_ID_L_CKS
        strName = APP_NAME_L_CKS
      Case APP_ID_L_CT
        strName = APP_NAME_L_CT
      Case APP_ID_L_CGS
        strName = APP_NAME_L_CGS
      Case APP_ID_L_CRS
        strName = APP_NAME_L_CRS
      Case APP_ID_L_CST
        strName = APP_NAME_L_CST
      Case APP_ID_P_U
        strName = APP_NAME_P_U
      Case APP_ID_P_M
        strName = APP_NAME_P_M
      Case APP_ID_P_V
        strName = APP_NAME_P_V
      Case APP_ID_P_MV
        strName = APP_NAME_P_MV
      Case APP_ID_L_MU
        strName = APP_NAME_L_MU
      Case APP_ID_L_UV
        strName = APP_NAME_L_UV
      Case APP_ID_L_MUV
        strName = APP_NAME_L_MUV
      Case Else
        strName = "スタンダード"
    End Select
    ' The brackets are added after the Select, so every result, including the fallback, comes back
    ' as 【name】.
    strName = "【" & strName & "】"

    If blnShowCorporate = True Then

    End If

    Return strName
  End Function

  'ヘルプファイルの表示------------------------------------
  ''' <summary>
  ''' ヘルプファイルの表示
  ''' </summary>
  ''' <param name="frmParent">親フォーム</param>
  ''' <param name="strFile">リンク先ファイル名(パス除く)</param>
  ''' <remarks></remarks>
  Public Overloads Shared Sub ShowHelp(ByVal frmParent As System.Windows.Forms.Form, Optional ByVal strFile As String = "", Optional ByVal strAddURL As String = "")
    'アプリごとの分岐
    Dim strCallHelpFile As String '呼び出す先ファイル名
    Dim strHelpFilePath As String  'フォルダパス
    Dim strHelpFileName As String  'ファイル名

    'アセンブリ名(戻り値)
    Dim strAssembryName As String = My.Application.Info.AssemblyName

    ' The help file is chosen by the running assembly's name, which is compared case-sensitively
    ' as written.
    If strAssembryName = "PatStory" Then
      strCallHelpFile = HELP_FILE_APP_CHK
    ElseIf strAssembryName = "PatStory3" Then
      strCallHelpFile = HELP_FILE_RES
    ElseIf strAssembryName = "ResViewer" Then
      strCallHelpFile = HELP_FILE_RVW
    ElseIf strAssembryName = "PatStory5" Then
      strCallHelpFile = HELP_FILE_ANA
    Else
      ' Any other assembly returns without showing help and without reporting an error.
      Exit Sub '無効なアセンブリ
    End If

    'パスをつなげる
    strHelpFilePath = System.IO.Path.Combine(modAddInDBMng_StartUpCW.m_strWorkFolder, strCallHelpFile)

    '移動先ファイルの指定が無ければそのままヘルプファイル名を表示
    If strFile = "" Then
      ' When no topic is given, the help file opens at its default topic.
      System.Windows.Forms.Help.ShowHelp(frmParent, strHelpFilePath, System.Windows.Forms.HelpNavigator.Topic)
    Else
      '移動先ファイル名
      strHelpFileName = LCase(strFile) & HTML_HELP_EXT
      ' The topic name is lowercased and given HTML_HELP_EXT, and then strAddURL is appended
      ' unchanged. So strFile "Main" becomes "main" followed by the extension and then any
      ' strAddURL text.
      System.Windows.Forms.Help.ShowHelp(frmParent, strHelpFilePath, System.Windows.Forms.HelpNavigator.Topic, strHelpFileName & strAddURL)
    End If
  End Sub

  ''' <summary>
  ''' 指定されたヘルプファイルを表示
  ''' </summary>
  ''' <param name="frmParent"></param>
  ''' <param name="strID"></param>
  ''' <param name="htp"></param>
  ''' <remarks></remarks>
  Public Overloads Shared Sub ShowHelp(ByVal frmParent As System.Windows.Forms.Form, _
                                       ByVal strID As String, _
                                       ByVal htp As HELP_TYPE, _
                                       Optional ByVal strAddURL As String = "")
    Dim strFName As String = ""
    ' An empty ID leaves strFName as "", so the path-based overload opens the default topic. A
    ' HELP_TYPE other than Form or Tips adds no prefix and uses only the lowercased ID.
    If strID <> "" Then
      Select Case htp
        Case HELP_TYPE.Form
          strFName = "form_"
        Case HELP_TYPE.Tips
          strFName = "tips_"
      End Select
      ' For example, strID "Edit" with HELP_TYPE.Form gives "form_edit". The extension is added
      ' later by the other overload.
      strFName = strFName & LCase(strID)
    End If
    ' The arguments (Form, String, String) match the first overload, which picks the help file and
    ' adds the extension.
    Call ShowHelp(frmParent, strFName, strAddURL)

  End Sub


#End Region

#Region "取得"
  ''' <summary>
  ''' 新しいバージョン情報テーブルを取得
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function GetdtVersion(Optional ByVal ver As System.Version = Nothing) As DataTable
    Dim dt As New DataTable
    Dim dr As DataRow
    ' With no argument, the running assembly's version is used. Only Major and Minor are stored,
    ' and Build and Revision are dropped.
    If ver Is Nothing Then
      ver = My.Application.Info.Version
    End If
    dt.TableName = "VERSION"
    dt.Columns.Add("MAJOR", GetType(Integer))
    dt.Columns.Add("MINOR", GetType(Integer))
    dr = dt.NewRow
    dr.Item("MAJOR") = ver.Major
    dr.Item("MINOR") = ver.Minor
    dt.Rows.Add(dr)
    ' AcceptChanges moves the single row from Added to Unchanged, so GetChanges or a later adapter
    ' update will not treat it as a new row.
    dt.AcceptChanges()
    Return dt
  End Function

#End Region
End Class

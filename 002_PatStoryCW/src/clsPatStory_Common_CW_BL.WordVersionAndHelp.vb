' Works out which Word document formats the program may offer by asking a running or newly started
' Word instance over COM for its version, and keeps that version in a shared field for the rest of
' the process. The extension check and every file-dialog filter helper go through
' AvailableWordExtension, which maps the stored version to Docx, Doc or None, so the first call to
' any of them may have to start Word. The file also builds display names from application IDs by
' joining a series name with a bracketed type name. It opens the compiled help file that matches
' the running assembly.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.IO.Packaging
Imports Microsoft.Office.Interop
Imports System.Drawing
Imports System.Runtime.InteropServices

Partial Public Class clsPatStory_Common_CW_BL

#Region "Word バージョン"
    'Word が利用できるかどうか。そしてバージョンは？
    Private Shared m_verWord As System.Version = Nothing

    ''' <summary>
    ''' Word 利用可否とファイル形式拡張子
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function AvailableWordExtension(Optional ByVal blnIsAddIn As Boolean = False) As AVAILABLE_WORD_FILE_EXT
        ' When called for the add-in, Docx is returned at once and Word is never probed, so this
        ' path cannot start a Word process.
        If blnIsAddIn = True Then
            Return AVAILABLE_WORD_FILE_EXT.Docx
        End If
        Dim verApp As System.Version = GetWordVersion()
        ' Example: a reported version of "16.0" parses to 16.0, which is at least 12.0, giving
        ' Docx; "11.0" falls to the next branch and gives Doc.
        If verApp >= New System.Version(12, 0) Then
            Return AVAILABLE_WORD_FILE_EXT.Docx
        ElseIf verApp >= New System.Version(9, 0) Then
            Return AVAILABLE_WORD_FILE_EXT.Doc
        Else
            ' Versions below 9.0 land here, including the 0.0 value that GetWordVersion stores
            ' after repeated failures.
            Return AVAILABLE_WORD_FILE_EXT.None
        End If
    End Function

    ''' <summary>
    ''' Wordのバージョンを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWordVersion() As System.Version
        ' m_verWord is filled on the first successful or finally failed probe and reused
        ' afterwards, so Word is contacted at most once per process unless the field is reset
        ' elsewhere.
        If (m_verWord Is Nothing) Then
            Dim intLoop As Integer = 0

            ' Each pass tries once to reach Word; only Exit While leaves the loop, on success or
            ' after the retry limit.
            While (True)
                Dim appWordObj As Object = Nothing
                Dim objVersion As Object = Nothing
                Dim strVersion As String = ""
                Dim blnOpenNew As Boolean = False
                Dim verOpen As System.Version = Nothing

                Try
                    Try
                        ' Attaching to an already running Word is tried first; GetObject throws
                        ' when none is registered, which switches to creating a new instance.
                        appWordObj = GetObject(, "Word.Application")
                    Catch exAppOpen As Exception
                        appWordObj = CreateObject("Word.Application")
                        ' Marks that this call owns the instance, so the Finally block quits only
                        ' a Word it started itself and leaves the user's own Word running.
                        blnOpenNew = True
                    End Try
                    ' Alerts are turned off while the version is read; for an attached instance
                    ' the Finally block turns them back on.
                    appWordObj.DisplayAlerts = False
                    objVersion = appWordObj.Version
                    strVersion = objVersion.ToString
                    ' The Version constructor needs at least a major and minor part, such as
                    ' "16.0"; a string it cannot parse throws and is handled like any other
                    ' failure, with a retry.
                    m_verWord = New Version(strVersion)

                    ' Leaving the loop from inside Try still runs the Finally block, so the COM
                    ' objects are released before the result is returned.
                    Exit While

                Catch exSystem As Exception
                    ' Each failure is logged with the current retry count, starting at 0 for the
                    ' first attempt.
                    clsLog_CW.WriteLog("clsPatStoryCommon_BL.GetWordVersion",
                                                   clsLog_CW.ERR_LEVEL.ERR,
                                                   exSystem.ToString & vbCrLf &
                                                   "Retry:" & intLoop.ToString)
                    Threading.Thread.Sleep(1000)
                    intLoop += 1
                    ' Trace: failures raise intLoop to 1, 2, … 6, and only at 6 does this test
                    ' pass, so there are six attempts with a one-second sleep after each failure
                    ' before giving up.
                    If 5 < intLoop Then

                        ' Storing 0.0 stops any further probing for the process, and
                        ' AvailableWordExtension then reports None.
                        m_verWord = New System.Version(0, 0)

                        Exit While
                    End If
                    Continue While
                Finally
                    ' Cleanup runs only when a Word object was obtained; if CreateObject itself
                    ' threw, there is nothing to release.
                    If appWordObj IsNot Nothing Then
                        clsUtil_CW.MRComObject(objVersion)
                        If blnOpenNew = True Then
                            Try
                                ' If Quit throws, the flag is cleared so the next step still tries
                                ' to restore alerts on the instance that stays open.
                                appWordObj.Quit()
                            Catch ex As Exception
                                blnOpenNew = False
                            End Try
                        End If
                        If blnOpenNew = False Then
                            appWordObj.DisplayAlerts = True
                        End If
                        ' The version object and the application reference are released explicitly
                        ' so the COM references do not linger until garbage collection.
                        clsUtil_CW.MRComObject(appWordObj)
                    End If
                End Try
            End While
        End If
        Return m_verWord
    End Function

    ''' <summary>
    ''' 材料変換で利用可能な Word 拡張子かどうか
    ''' </summary>
    ''' <param name="strExt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsAvailableWordFileExt(ByVal strExt As String) As Boolean
        ' Called without the add-in flag, so the result always depends on the Word version
        ' actually detected.
        Dim ext As AVAILABLE_WORD_FILE_EXT = AvailableWordExtension()

        ' Both sides are lowercased, so ".DOCX" and ".docx" match alike; anything other than the
        ' three listed extensions, including an empty string, returns False.
        Select Case LCase(strExt)
            Case LCase(".docx"), LCase(".docm")
                ' Open XML extensions (.docx, .docm) are accepted only when Word is version 12 or
                ' later.
                Return (ext = AVAILABLE_WORD_FILE_EXT.Docx)

            Case LCase(".doc")
                Select Case ext
                    ' A .doc file can be handled by either Word level; only when no usable Word
                    ' was found is it refused.
                    Case AVAILABLE_WORD_FILE_EXT.Doc, AVAILABLE_WORD_FILE_EXT.Docx
                        Return True
                    Case Else
                        Return False
                End Select

            Case Else
                Return False
        End Select
    End Function


    'ファイルダイアログのフィルタ取得

    ''' <summary>
    ''' パット君データのオープンファイルダイアログのフィルタを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileDialogFilter_PatStoryData_AllowText(Optional ByVal blnIsAddIn As Boolean = False) As String
        ' The add-in flag is passed through, so in the add-in the Docx filter is chosen without
        ' probing Word.
        Select Case AvailableWordExtension(blnIsAddIn)
            Case AVAILABLE_WORD_FILE_EXT.Docx
                'Wordが使用可能な場合は改行後の半角スペース等を許可するテキストも一覧に表示する
                Return FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOCX1
            Case AVAILABLE_WORD_FILE_EXT.Doc
                Return FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOC1
            Case Else
                Return FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT1
        End Select
    End Function

    ''' <summary>
    ''' パット君データのオープンファイルダイアログのフィルタを返す W Word 内容含むファイル形式のみ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileDialogFilter_PatStoryData_WithImage() As String
        Select Case AvailableWordExtension()
            Case AVAILABLE_WORD_FILE_EXT.Docx
                Return FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOCX
            Case AVAILABLE_WORD_FILE_EXT.Doc
                Return FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOC
            Case Else
                Return FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE
        End Select
    End Function

    ''' <summary>
    ''' 分析データのオープンファイルダイアログのフィルタを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileDialogFilter_AnalyzeData_AllowText() As String
        Select Case AvailableWordExtension()
            Case AVAILABLE_WORD_FILE_EXT.Docx
                'Wordが使用可能な場合は改行後の半角スペース等を許可するテキストも一覧に表示する
                Return FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOCX
            Case AVAILABLE_WORD_FILE_EXT.Doc
                Return FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOC
            Case Else
                Return FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT
        End Select
    End Function


    ''' <summary>
    ''' テキストファイルのオープンファイルダイアログのフィルタを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileDialogFilter_TextData() As String
        ' Like the other filter getters, the filter string widens with the detected Word level,
        ' and the last branch is used when Word is unavailable.
        Select Case AvailableWordExtension()
            Case AVAILABLE_WORD_FILE_EXT.Docx
                Return FILE_DIALOG_FILTER_TEXT_DOCX_DATA
            Case AVAILABLE_WORD_FILE_EXT.Doc
                Return FILE_DIALOG_FILTER_TEXT_DOC_DATA
            Case Else
                Return FILE_DIALOG_FILTER_TEXT_DATA
        End Select
    End Function
#End Region

#Region "パット君アプリ名称取得"
    ''' <summary>
    ''' パット君ストーリーのアプリケーション名称を取得する
    ''' </summary>
    ''' <param name="strAppID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPatStoryAppName(Optional ByVal strAppID As String = "",
                                              Optional ByVal blnShowCorporate As Boolean = False,
                                              Optional ByVal blnShowAppType As Boolean = True) As String
        Dim strAppTypeName As String = "" '種類名
        Dim strAppName As String = "" '結果
        'シリーズ名の取得
        strAppName = GetPatStorySeriesName(strAppID)
        ' GetPatStorySeriesName always adds a prefix, so this is never empty, and the type name is
        ' appended whenever blnShowAppType is True.
        If strAppName <> "" Then
            If blnShowAppType = True Then
                'バージョン名の取得
                strAppTypeName = GetPatStoryAppTypeName(strAppID)
                If strAppTypeName <> "" Then
                    strAppName &= strAppTypeName
                End If
            End If
        End If

        If blnShowCorporate Then
        End If

        Return strAppName
    End Function

    ''' <summary>
    ''' シリーズ名だけを取得
    ''' </summary>
    ''' <param name="strAppID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPatStorySeriesName(ByVal strAppID As String) As String
        Dim strAppName As String = ""

        ' An ID that matches no case leaves the series name empty, so the result is just the fixed
        ' prefix.
        Select Case strAppID

            Case APP_ID_APP_CHK, APP_ID_ACS, APP_ID_ACT, APP_ID_ACST,
                APP_ID_ACR, APP_ID_ACRS, APP_ID_ACRT, APP_ID_ACKRS, APP_ID_ACRST,
                APP_ID_ACSW, APP_ID_ACKST, APP_ID_ACKRST, APP_ID_ACKRSTW
                'アプケイ
                strAppName = SERIES_NAME_APP_CHK

            Case APP_ID_APP, APP_ID_L_A, APP_ID_L_B, APP_ID_L_R, APP_ID_L_AR, APP_ID_L_BR, APP_ID_P_R, APP_ID_L_AW, APP_ID_P_W
                'アプリ
                strAppName = SERIES_NAME_APP

            Case APP_ID_CHK, APP_ID_L_C, APP_ID_L_G, APP_ID_L_CG, APP_ID_L_CS, APP_ID_L_GS, APP_ID_L_CGS, APP_ID_L_CRS, APP_ID_L_S, APP_ID_L_T, APP_ID_L_ST,
                 APP_ID_S_C, APP_ID_P_S, APP_ID_P_T, APP_ID_P_ST, APP_ID_P_KST, APP_ID_P_AS, APP_ID_P_RS, APP_ID_CHK_P_R, APP_ID_CHK_P_W, APP_ID_P_SW,
                 APP_ID_L_CT, APP_ID_L_CS, APP_ID_L_CK, APP_ID_P_K, APP_ID_P_KS, APP_ID_L_CKS, APP_ID_L_K
                'チェック
                strAppName = SERIES_NAME_CHK

            Case APP_ID_RES, APP_ID_L_P, APP_ID_P_U
                'リサーチャー
                strAppName = SERIES_NAME_RES

            Case APP_ID_ANA, APP_ID_L_U, APP_ID_L_MU, APP_ID_L_UV, APP_ID_L_MUV, APP_ID_P_M, APP_ID_P_V, APP_ID_P_MV
                '分析
                strAppName = SERIES_NAME_ANA

        End Select

        ' The bracketed prefix is added in every case, including for unknown IDs.
        strAppName = "『PATSTORY』" & strAppName
        Return strAppName
    End Function

    ''' <summary>
    ''' パット君_ストーリーのアプリ名称 種類名だけを返す
    ''' </summary>
    ''' <param name="strAppID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPatStoryAppTypeName(ByVal strAppID As String, Optional ByVal blnShowCorporate As Boolean = False) As String
        Dim strAppName As String = ""
        'バージョン
        Select Case strAppID
            Case APP_ID_L_A
                strAppName = APP_NAME_L_A
            Case APP_ID_L_B
                strAppName = APP_NAME_L_B
            Case APP_ID_L_R
                strAppName = APP_NAME_L_R
            Case APP_ID_L_AR
                strAppName = APP_NAME_L_AR
            Case APP_ID_L_AW
                strAppName = APP_NAME_L_AW
            Case APP_ID_L_BR
                strAppName = APP_NAME_L_BR
            Case APP_ID_P_R
                strAppName = "Plus Ｒ"
            Case APP_ID_P_W
                strAppName = "Plus Ｗ"
            Case APP_ID_CHK_P_R
                strAppName = "Plus Ｒ"


            Case APP_ID_L_C
                strAppName = APP_NAME_L_C
            Case APP_ID_L_G
                strAppName = APP_NAME_L_G
            Case APP_ID_L_S
                strAppName = APP_NAME_L_S
            Case APP_ID_L_T
                strAppName = APP_NAME_L_T
            Case APP_ID_L_K
                strAppName = APP_NAME_L_K
            Case APP_ID_L_ST
                strAppName = APP_NAME_L_ST

            Case APP_ID_P_K
                strAppName = APP_NAME_P_K
            Case APP_ID_P_S
                strAppName = "Plus Ｓ"
            Case APP_ID_P_T
                strAppName = "Plus Ｔ"
            Case APP_ID_P_ST
                strAppName = "Plus ＳＴ"
            Case APP_ID_P_KST
                strAppName = "Plus ＫＳＴ"
            Case APP_ID_P_AS
                strAppName = APP_NAME_P_AS
            Case APP_ID_P_KS
                strAppName = APP_NAME_P_KS
            Case APP_ID_P_RS
                strAppName = "Plus ＲＳ"

            Case APP_ID_CHK_P_W
                strAppName = "Plus Ｗ"
            Case APP_ID_P_SW
                strAppName = "Plus ＳＷ"


            Case APP_ID_ACS
                strAppName = "Plus Ｓ"
            Case APP_ID_ACT
                strAppName = "Plus Ｔ"
            Case APP_ID_ACST
                strAppName = "Plus ＳＴ"
            Case APP_ID_ACR
                strAppName = "Plus Ｒ"
            Case APP_ID_ACRS
                strAppName = "Plus ＲＳ"
            Case APP_ID_ACRT
                strAppName = APP_NAME_ACRT
            Case APP_ID_ACSW
                strAppName = "Plus ＳＷ"
            Case APP_ID_ACKRS
                strAppName = APP_NAME_ACKRS
            Case APP_ID_ACRST
                strAppName = APP_NAME_ACRST
            Case APP_ID_ACKST
                strAppName = "Plus ＫＳＴ"
            Case APP_ID_ACKRST
                strAppName = APP_NAME_ACKRST
            Case APP_ID_ACKRSTW
                strAppName = APP_NAME_ACKRSTW

            Case APP_ID_L_P
                strAppName = APP_NAME_L_P
            Case APP_ID_L_U
                strAppName = APP_NAME_L_U
            Case APP_ID_L_M
                strAppName = APP_NAME_L_M
            Case APP_ID_L_V
                strAppName = APP_NAME_L_V
            Case APP_ID_L_CG
                strAppName = APP_NAME_L_CG
            Case APP_ID_L_CS
                strAppName = APP_NAME_L_CS
            Case APP_ID_L_GS
                strAppName = APP_NAME_L_GS
            Case APP_ID_L_CK
                strAppName = APP_NAME_L_CK
            Case APP_ID_L_CKS
                strAppName = APP_NAME_L_CKS
            Case APP_ID_L_CT
                strAppName = APP_NAME_L_CT
            Case APP_ID_L_CGS
                strAppName = APP_NAME_L_CGS
            Case APP_ID_L_CRS
                strAppName = APP_NAME_L_CRS
            Case APP_ID_L_CST
                strAppName = APP_NAME_L_CST

            Case APP_ID_P_U
                strAppName = APP_NAME_P_U
            Case APP_ID_P_M
                strAppName = APP_NAME_P_M
            Case APP_ID_P_V
                strAppName = APP_NAME_P_V
            Case APP_ID_P_MV
                strAppName = APP_NAME_P_MV

            Case APP_ID_L_MU
                strAppName = APP_NAME_L_MU
            Case APP_ID_L_UV
                strAppName = APP_NAME_L_UV
            Case APP_ID_L_MUV
                strAppName = APP_NAME_L_MUV


            ' Any ID not listed, including an empty one, gets the default label; for example, an
            ' empty ID yields that label inside 【】.
            Case Else
                strAppName = "スタンダード"
        End Select


        'バージョン名の追加
        strAppName = "【" & strAppName & "】"

        If blnShowCorporate = True Then
        End If

        ' The returned name is always wrapped in 【】, so callers append it directly after the
        ' series name without a separator.
        Return strAppName
    End Function

#End Region

    ''' <summary>
    ''' パット君用ヘルプ呼び出し
    ''' </summary>
    ''' <param name="frmParent"></param>
    ''' <param name="strFile"></param>
    ''' <param name="strAddURL"></param>
    ''' <remarks></remarks>
    Public Shared Sub ShowHelp(ByVal frmParent As System.Windows.Forms.Form, Optional ByVal strFile As String = "", Optional ByVal strAddURL As String = "")
        Dim strHelpFile As String
        Dim strLoadHelpFile As String
        Dim strAssemblyName As String

        ' The help file is chosen by the running executable's assembly name, so the same shared
        ' code opens a different help file in each application.
        strAssemblyName = My.Application.Info.AssemblyName
        Select Case strAssemblyName
            Case "PatStory"
                strHelpFile = HELP_FILE_APP_CHK
            Case "PatStory3"
                strHelpFile = HELP_FILE_RES
            Case "ResViewer"
                strHelpFile = HELP_FILE_RVW
            Case "PatStory5"
                strHelpFile = HELP_FILE_ANA
            Case Else
                ' For an assembly not listed, no help is shown and the call returns silently.
                Exit Sub
        End Select
        'パス追加
        strLoadHelpFile = Path.Combine(modPatStoryCW.m_strWorkFolder, strHelpFile)

        ' With no file given, the help file opens at its default topic.
        If strFile = "" Then
            'フォルダの場合
            Help.ShowHelp(frmParent, strLoadHelpFile, HelpNavigator.Topic)
        Else
            'ファイルの場合 URLにファイル名をつける
            Dim strURL As String
            ' The topic file name is lowercased before the help extension constant is appended;
            ' for example, "Main" becomes "main" followed by that extension.
            strURL = LCase(strFile) & HTML_HELP_EXT
            ' strAddURL is appended unchanged and not lowercased, so an anchor or suffix passed by
            ' the caller keeps its case.
            Help.ShowHelp(frmParent, strLoadHelpFile, HelpNavigator.Topic, strURL & strAddURL)
        End If


    End Sub
End Class

' Sets up the Word ribbon: on load it fetches the product authorization status, passes it to the
' add-in, and then initializes either at once or when the add-in raises Started. Initialization
' installs a keyboard hook whose keys map to function IDs, and app_DocKeyPressed dispatches them
' under three permission flags. Image insertion and sample-word configuration run from ribbon
' buttons or shortcuts, owning their dialogs by the Word window handle and reselecting the
' document afterwards. Per-window sign/name data is read from m_dicDocBySignName, and unknown
' windows get empty lists.
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsUtil_CW

Partial Public Class rbnCW
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind them; cmdInsertImage2 and
    ''' cmdConfigSampleWord2 share click handlers with cmdInsertImage and cmdConfigSampleWord.
    ''' </summary>
    Friend WithEvents cmdClaimPaste As RibbonButton
    Friend WithEvents cmdALLChk As RibbonButton
    Friend WithEvents cmdClaimChk As RibbonButton
    Friend WithEvents cmdSpecWordChk As RibbonButton
    Friend WithEvents cmdSignChk As RibbonButton
    Friend WithEvents cmdFigureChk As RibbonButton
    Friend WithEvents cmdAbout2 As RibbonButton
    Friend WithEvents cmdHelp2 As RibbonButton
    Friend WithEvents Btn_test As RibbonButton
    Friend WithEvents Btn_AI1 As RibbonButton
    Friend WithEvents cmdStartR_sub As RibbonButton
    Friend WithEvents Button1 As RibbonButton
    Friend WithEvents cmdConfigSampleWord2 As RibbonButton
    Friend WithEvents cmdInsertImage2 As RibbonButton
    Friend WithEvents cmdSetShortCut2 As RibbonButton
    Friend WithEvents cmdAboveChk As RibbonButton
    Friend WithEvents cmdClearSet As RibbonButton
    Friend WithEvents cmdClearSet_chk As RibbonButton
    Friend WithEvents cmdSetAITest As RibbonButton
    Friend WithEvents cmdAIEnd As RibbonButton
    Friend WithEvents cmdSetAITest2 As RibbonButton
    Friend WithEvents cmdAIEnd2 As RibbonButton

    ''' <summary>
    ''' Authorization status is requested and handed to SetFunctionAvailable before SetUserType and
    ''' SetInit run; any exception is shown to the user rather than rethrown.
    ''' </summary>
    Private Sub rbnCW_Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        Try
            Dim tAddin As ThisAddIn_CW = Globals.ThisAddIn_CW
            Dim AuthInfo As DRALARAAddin_BL.UserInfo = clsPatStoryCW_BL.AuthProduct(DRALARAAddin_BL.ParaInfo.REQ_TYPE.Status, Nothing)
            tAddin.SetFunctionAvailable(AuthInfo)

            SetUserType()

            ' SetInit runs here only if the add-in is already Ready; otherwise it is deferred to
            ' the Started event.
            If tAddin.Ready = True Then
                SetInit()
            Else
                AddHandler tAddin.Started, AddressOf Addin_Started
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.rbnCW_Load", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Upper-cases the key and turns every letter O into the digit zero, e.g. "foo1" becomes "FOO1"
    ''' and then "F001".
    ''' </summary>
    Private Function ArrangePKeyFormat(ByVal strKey As String) As String
        Return Replace(UCase(strKey), "O", "0")
    End Function

    Private Sub Addin_Started(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim tAddin As ThisAddIn_CW = sender
            ' Unsubscribing first means a later Started raise cannot run SetInit again, which
            ' would attach a second DocKeyPressed handler and run each shortcut twice.
            RemoveHandler tAddin.Started, AddressOf Addin_Started

            SetInit()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.Addin_Started", ex)
        End Try
    End Sub
    Private Sub SetInit()
        'set shortcutkey
        m_sk = New ShortCutKeyInfo
        ' The intercepted keys come from the user's shortcut settings in m_sk, which
        ' app_DocKeyPressed also uses to turn a pressed key back into a function ID.
        InterceptKeys.SetTargetKeys(m_sk.GetUserSetKeys)
        AddHandler InterceptKeys.DocKeyPressed, AddressOf app_DocKeyPressed

        Dim strEDIT_THEME_XML As String = CType(m_htParaUser("EDIT_THEME_XML"), String)
        Dim strThemeId As String = CType(m_htParaUser("EDIT_THEME_ID"), String)
        Dim nThemeId As Integer = 0
        ' A missing or non-numeric theme ID falls back to 0, e.g. "abc" gives 0, and that value
        ' feeds both the theme setting and the drop-down.
        If Integer.TryParse(strThemeId, nThemeId) = False Then
            nThemeId = 0
        End If

        Me.ThemeSetting = New EditThemeSetting(strEDIT_THEME_XML, nThemeId)

        SetEditThemeDropDown(nThemeId)

        clsAILink.AI_InstallCheck()
        ShowWarningWinFireWallMsg()
        ' The AI service start is skipped when m_AI_InsFile is empty.
        If m_AI_InsFile = "" Then
        Else
            clsAILink.Service_start(Me.Parent, False)
        End If
    End Sub
    ''' <summary>
    ''' Help, About and SetShortCut run without any permission check; editing functions need
    ''' AllowExec, claim checking needs AllowCheck, and database setup or import needs AllowUse,
    ''' which is AllowExec or AllowUse_App_N. Each ID appears in only one Select, so a key triggers
    ''' at most one action, and an unmapped key does nothing.
    ''' </summary>
    Private Sub app_DocKeyPressed(ByVal sender As Object, ByVal e As InterceptKeys.DocKeyPressedEventArgs)
        Try
            Dim tAddin As ThisAddIn_CW = Globals.ThisAddIn_CW
            Dim AllowExec As Boolean = tAddin.AllowUse_App
            Dim AllowExec_UseNotCheck As Boolean = tAddin.AllowUse_App_N
            Dim AllowUse As Boolean = AllowExec OrElse AllowExec_UseNotCheck
            Dim AllowCheck As Boolean = tAddin.AllowUse_Chk
            Dim strFuncChk As String = m_sk.GetFuncIDByKey(e.PressedKey)

            Select Case strFuncChk
                Case "Help"
                    ShowHelp()
                Case "About"
                    ShowAbout()
                Case "SetShortCut"
                    SetShortCut()

            End Select

            If AllowExec = True Then
                Select Case strFuncChk
                    Case "EditDocInfoSetUp"
                        EditDocInfoSetUp()

                    Case "AllExec"
                        AllExec()
                    Case "RefClaimToTitleEtc"
                        RefClaimToTitleEtc()

                    Case "RefClaimToOutline"
                        RefClaimToOutline()
                    Case "RefClaimToForm"
                        RefClaimToForm()

                    Case "RefDocToSign"
                        ' A new empty list is passed, so a shortcut-driven sign replacement starts
                        ' with no prior replacement pairs.
                        Dim lstReplaceSign As New List(Of KeyValuePair(Of String, String))
                        RefDocToSign(lstReplaceSign)

                    Case "RefSubject_ClaimToSummary"
                        SelectSubjectForSummary()

                    Case "RefFormToFig"
                        RefFormToFig()
                    Case "InsertClaimNo_AfterInCaret"
                        InsertClaimNo(True)
                    Case "InsertClaimNo_Last"
                        InsertClaimNo(False)
                    Case "ResetClaimNo"
                        ResetClaimNo(True)
                    Case "subClaimUp"
                        subClaimUp()

                    Case "InsertAboveWord"
                        InsertAboveWord()

                    Case "InsertSignByName_SelectedRange"
                        InsertSignByName()
                    Case "InsertNameBySign_SelectedRange"
                        InsertNameBySign()

                    Case "StartR"
                        ' The StartR mode depends on whether tabAppCW is visible: visible gives
                        ' START_R_TYPE.StartR, hidden gives START_R_TYPE.Pro.
                        If tabAppCW.Visible = True Then
                            StartR(START_R_TYPE.StartR)
                        Else
                            StartR(START_R_TYPE.Pro)
                        End If

                    Case "InsertNameByEnteredChar"
                        InsertNameByEnteredChar()

                    Case "SearchSpecData"
                        SearchSpecData()
                    Case "SearchTermEtc"
                        SearchTermEtc()
                    Case "ConfigSampleWord"
                        ConfigSampleWord()
                    Case "InsertImage"
                        InsertImage()

                End Select
            End If
            If AllowCheck = True Then
                Select Case strFuncChk
                    Case "subCheckClaim"
                        subCheckClaim()

                End Select
            End If

            If AllowUse = True Then
                Select Case strFuncChk
                    Case "SetUpDB"
                        SetUpDB()

                    Case "ImportSpecData"
                        ImportSpecData()

                End Select
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.app_DocKeyPressed", ex)

        End Try
    End Sub
    Private Sub InsertNameByEnteredChar()
        Dim tAddin As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim tpane As Microsoft.Office.Tools.CustomTaskPane = Nothing
        ' If the reference-words control is unavailable, the shortcut does nothing.
        Dim orefWords As ctrRefWords_CW = tAddin.GetRefWordsCtrl(tpane, False)
        If orefWords Is Nothing Then
            Exit Sub
        End If
        orefWords.InsertNameByEnteredChar()
    End Sub
    Private Sub cmdInsertImage_Click(ByVal sender As Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cmdInsertImage.Click, cmdInsertImage2.Click
        Try
            InsertImage()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdInsertImage_Click", ex)
        End Try
    End Sub

    Private Sub InsertImage()
        Dim tAddin As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim oWin As Window = tAddin.Application.ActiveDocument.ActiveWindow
        If oWin Is Nothing Then Exit Sub
        ' Continues only when IsNotAutoCompressPictures returns True; this early exit comes before
        ' the Try, so the document is not reselected.
        If IsNotAutoCompressPictures(oWin) = False Then Exit Sub


        Dim oWordWin As clsPatStoryCW_BL.WordWindow = Nothing
        HeaderClearFormatting(oWin)
        Dim strFileFilter As String
        ' PDF files are offered only when IsAvailableGS is True; FilterIndex 1 then selects the
        ' combined "all usable files" entry.
        If IsAvailableGS() = True Then
            strFileFilter = "可利用文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf,*.pdf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf;*.pdf|" &
                                            "图片文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf|" &
                                            "pdf文件(*.pdf)|*.pdf"
        Else
            strFileFilter = "图片文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf"
        End If
        Try

            Dim vFileName() As String
            ' Wrapping the Word window handle lets both dialogs be modal to the Word window
            ' instead of floating free.
            oWordWin = New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(oWin))

            vFileName = Nothing
            Using ofdLg As New System.Windows.Forms.OpenFileDialog()
                ofdLg.Filter = strFileFilter
                ofdLg.Multiselect = True
                ofdLg.FilterIndex = 1

                'ダイアログを表示する
                If ofdLg.ShowDialog(oWordWin) = System.Windows.Forms.DialogResult.Cancel Then
                    ' Cancelling leaves through the Finally block, so the document is still
                    ' reselected.
                    Exit Sub
                End If

                vFileName = ofdLg.FileNames

            End Using
            Using dlg As New dlgInsertImage_CW(vFileName, oWin, oWordWin)
                ' The insert dialog is shown only when it reports Ready after receiving the
                ' selected file names.
                If dlg.Ready = True Then
                    dlg.ShowDialog(oWordWin)
                End If
            End Using
        Finally
            ' Runs on normal exit, cancel and exception alike; exceptions still propagate to the
            ' click handler, which reports them.
            SelectWordDoc(oWin)
        End Try

    End Sub

    Private Sub cmdConfigSampleWord_Click(sender As Object, e As RibbonControlEventArgs) Handles cmdConfigSampleWord.Click, cmdConfigSampleWord2.Click
        Try
            ConfigSampleWord()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.Parent, "rbnCW.cmdConfigSampleWord_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The search dialog's default text is the specification, claims and summary sections of the
    ''' document body joined by line breaks and passed through TrimMultiLine;
    ''' SampleWordConfigChanged is raised only when the dialog returns OK.
    ''' </summary>
    Private Sub ConfigSampleWord()

        Dim tAddin As ThisAddIn_CW = Globals.ThisAddIn_CW
        Dim oWin As Window = tAddin.Application.ActiveDocument.ActiveWindow
        If oWin Is Nothing Then Exit Sub

        Dim oDoc As Document = oWin.Document

        With oDoc
            Dim vRange As Range = .Range
            Dim oWordWin As clsPatStoryCW_BL.WordWindow = Nothing
            HeaderClearFormatting(oWin)
            Dim strText_Doc_body As String = GetDocTextData(oWin)

            Dim strDefaultSearchText As String = ""
            Using docText As New clsDocText_CW(False)
                docText.GetDocDataFromText(strText_Doc_body)
                strDefaultSearchText = clsUtil_CW.TrimMultiLine(docText.SpecificationText(True) & vbCrLf & docText.ClaimText(True) & vbCrLf & docText.SummaryText(True))
            End Using

            oWordWin = New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(oWin))

            Using dlg As New dlgSearchWordsInfoCW(strDefaultSearchText)
                If dlg.ShowDialog(oWordWin) = System.Windows.Forms.DialogResult.OK Then
                    RaiseEvent SampleWordConfigChanged()
                End If
            End Using
        End With


        ' Unlike InsertImage this is outside any Finally, so an exception above skips reselecting
        ' the document.
        SelectWordDoc(oWin)
    End Sub


    ''' <summary>
    ''' For a known window this returns the stored list object itself, so caller changes alter the
    ''' per-window state; for an unknown window a new empty list is returned each call and anything
    ''' added to it is not kept.
    ''' </summary>
    Default Public ReadOnly Property GetlstReplaceWord(ByVal oWin As Window) As List(Of KeyValuePair(Of String, String))
        Get

            If m_dicDocBySignName.ContainsKey(oWin) Then
                Return m_dicDocBySignName(oWin).m_lstReplaceWord
            End If
            Return New List(Of KeyValuePair(Of String, String))
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as the default property: the stored list when the window is known, otherwise a
    ''' fresh unstored empty list.
    ''' </summary>
    Public ReadOnly Property GetlstDelUpText(ByVal oWin As Window) As List(Of String)
        Get

            If m_dicDocBySignName.ContainsKey(oWin) Then
                Return m_dicDocBySignName(oWin).m_lstDelUpText
            End If
            Return New List(Of String)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup pattern, returning the stored sign/name pairs for the window or a fresh empty
    ''' list.
    ''' </summary>
    Public ReadOnly Property GetlstSignNameInfo(ByVal oWin As Window) As List(Of KeyValuePair(Of String, String))
        Get

            If m_dicDocBySignName.ContainsKey(oWin) Then
                Return m_dicDocBySignName(oWin).m_lstSignNameInfo
            End If
            Return New List(Of KeyValuePair(Of String, String))
        End Get
    End Property

    Public ReadOnly Property GetlstName(ByVal oWin As Window) As List(Of String)
        Get
            Dim lstName As New List(Of String)
            If m_dicDocBySignName.ContainsKey(oWin) Then
                ' Drops names shorter than two characters and orders the rest longest first, so
                ' "Gearbox" comes before "Gear". Distinct compares whole key/value pairs, so a
                ' name under two signs stays twice:
                ' {("1","A"),("2","Gear"),("3","Gearbox"),("4","Gear")} yields
                ' "Gearbox","Gear","Gear".
                Dim rList = (From ms In m_dicDocBySignName(oWin).m_lstSignNameInfo
                            Where ms.Value.Length >= 2 _
                            Order By ms.Value.Length Descending
                            Select ms).Distinct
                lstName = (From ms In rList Select ms.Value).ToList
            End If
            Return lstName
        End Get
    End Property

End Class

' Edits a copy of the ribbon's theme setting and hands the ribbon only the last saved or loaded
' snapshot when the form closes. The list box is bound through one BindingSource to the set's
' ThemeList. Each selection change runs SetData, which first writes the on-screen values back into
' the theme whose ID is in m_intPrevSelectedID (RestoreData) and then loads the newly selected
' theme into the controls. m_blnLoaded is cleared while the list is rebound, so
' SelectedIndexChanged events raised by rebinding do not re-enter SetData. Saving and loading both
' refresh the m_thmOrg/m_intOrgId snapshot that FormClosing passes to the ribbon.
Imports PatStoryCW.EditThemeSetting.SentencePart
Imports PatStoryCW.EditThemeSetting
Imports System.Web.HttpUtility
Public Class dlgEditThemeSetUp_CW

    ''' <summary>
    ''' DBファイル拡張子
    ''' </summary>
    ''' <remarks></remarks>
    Const EDIT_THEME_FILE_EXT As String = "txml"
    ''' <summary>
    ''' DBファイル　ファイルダイアログ　フィルター
    ''' </summary>
    ''' <remarks></remarks>
    Const FILE_DIALOG_FILTER_THEME As String = _
        "主题设置文件(*." + EDIT_THEME_FILE_EXT + ")|*." + EDIT_THEME_FILE_EXT
    ''' <summary>
    ''' 新テーマのデフォルト名
    ''' </summary>
    ''' <remarks></remarks>
    Const NEW_THEME_DEFAULT_NAME As String = "新主题"
    ''' <summary>
    ''' ファイル名称が取得できない時の表示
    ''' </summary>
    ''' <remarks></remarks>
    Const NO_TITLE As String = "(无题)"
    ''' <summary>
    ''' フォーム　タイトル
    ''' </summary>
    ''' <remarks></remarks>
    Const FORM_TITLE As String = "文档编辑设置"
    ''' <summary>
    ''' 親コントロール
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_rbn As rbnCW = Nothing
    ''' <summary>
    ''' 編集中テーマ設定データ
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_thmSet As EditThemeSetting = Nothing
    ''' <summary>
    ''' 初期表示済フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_blnLoaded As Boolean = False
    ''' <summary>
    ''' 前回選択テーマID
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_intPrevSelectedID As Integer = -1
    ''' <summary>
    ''' 表示コントロール一覧
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_lstCtr As List(Of ctrEditTheme_CW) = Nothing
    ''' <summary>
    ''' オリジナル設定データ
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_thmOrg As EditThemeSetting = Nothing
    ''' <summary>
    ''' Theme ID that was selected when m_thmOrg was taken; FormClosing passes it to the ribbon's
    ''' drop-down.
    ''' </summary>
    Dim m_intOrgId As Integer = 0
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="rbn">親コントロール</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal rbn As rbnCW)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        m_rbn = rbn
        ' All editing works on this copy, so the ribbon's own setting is untouched until
        ' FormClosing replaces it.
        m_thmSet = m_rbn.ThemeSetting.Copy()
        SetInit()
    End Sub
    ''' <summary>
    ''' 初期表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInit()
        ' m_blnLoaded stays False for the whole of initialisation, so events fired while binding
        ' and selecting do not call SetData; the Finally turns it on even if a step throws.
        Try

            Call SetTitle()
            'テーマリスト設定
            Dim bsc As New BindingSource()
            ' The same BindingSource is reused later, when a file is loaded, a theme is added or
            ' SetData rebinds.
            bsc.DataSource = m_thmSet.ThemeList
            lbxTheme.DataSource = bsc
            lbxTheme.DisplayMember = "Name"
            lbxTheme.ValueMember = "ID"
            Dim intId As Integer = m_thmSet.CurrentID
            '選択アイテムの設定
            lbxTheme.SelectedValue = intId
            ' If CurrentID matches no theme, setting SelectedValue leaves the index at -1, so the
            ' first theme is shown instead.
            If lbxTheme.SelectedIndex < 0 Then
                lbxTheme.SelectedIndex = 0
            End If
            'タブ表示
            tpgOutline.Visible = True
            tpgForm.Visible = True
            tpgSummary.Visible = True
            '各値を設定
            Call SetData()
            m_intPrevSelectedID = Me.lbxTheme.SelectedValue
            ' The snapshot is taken after SetData, so it holds the setting as first displayed;
            ' FormClosing returns it unless a save or load replaces it.
            m_thmOrg = m_thmSet.Copy()
            m_intOrgId = intId
        Finally
            '初期表示済に設定
            m_blnLoaded = True

            '活性・非活性制御
            CtrlEnabled()
        End Try
    End Sub
    ''' <summary>
    ''' DBファイル　選択ボタン　クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSelectXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectXML.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = FILE_DIALOG_FILTER_THEME
            dlg.Multiselect = False
            dlg.FilterIndex = 1
            'ファイルダイアログの情報設定
            Call clsUtil_CW.SetFileDlg_FileInfo( _
                m_thmSet.FileName, _
                dlg, _
                True)
            ' Cancel leaves the current set and its unsaved edits in place.
            If dlg.ShowDialog(Me.Parent) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Dim strFileName As String = dlg.FileName
            Dim new_thmSet As New EditThemeSetting(strFileName, 0)
            ' A file that fails to load is reported with its path substituted for {0}, and nothing
            ' changes.
            If Not new_thmSet.Available Then
                clsPatStory_Msg_CW.ShowMsg(Me, _
                    clsPatStory_Msg_CW.MSG_TYPE.ERR, _
                    "文件格式不正确", _
                    "文件格式不正确。" + vbCrLf + _
                    "（{0}）", _
                    strFileName)
                Exit Sub
            End If
            ' The current set, including unsaved edits, is discarded here. Rebinding below must
            ' not fire SetData, whose RestoreData would copy the old controls' values into the
            ' newly loaded set.
            m_blnLoaded = False
            Try

                m_intPrevSelectedID = 0
                m_thmSet = new_thmSet
                Call SetTitle()
                '一覧のデータソース設定
                Dim bs As BindingSource = lbxTheme.DataSource
                bs.DataSource = m_thmSet.ThemeList
                ' False skips RestoreData for the same reason; the controls are simply refilled
                ' from the new set's selected theme.
                Call SetData(False)
                ' The loaded file becomes the snapshot the ribbon receives on close, even without
                ' a save.
                Call SetCurrentTheme()
            Finally
                m_blnLoaded = True
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' 明細の記載　チェックボックス　チェック状態変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkNeedDepend_Method_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '初期表示済の時
        If m_blnLoaded Then
            '活性・非活性制御
            CtrlEnabled()
        End If
    End Sub
    ''' <summary>
    ''' 活性・非活性制御
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CtrlEnabled()
        Dim theme As EditTheme = lbxTheme.SelectedItem
        ' The theme with ID 0 can never be deleted; cmdDelTheme_Click repeats the same check.
        Me.cmdDelTheme.Enabled = (Not theme Is Nothing AndAlso theme.ID <> 0)
        Me.pnlOutline_Dep.Enabled = Me.chkNeedDepend_Outline.Checked
    End Sub
    ''' <summary>
    ''' 従属の記載あり　チェックボックス　チェック状態変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkNeedDepend_Outline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNeedDepend_Outline.CheckedChanged
        '初期表示済の時
        If m_blnLoaded Then
            '活性・非活性制御
            CtrlEnabled()
        End If
    End Sub
    ''' <summary>
    ''' テーマ追加　ボタン　クリク
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdAddTheme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddTheme.Click
        ' The new ID is one past the largest existing ID, e.g. IDs 0, 1 and 4 give 5. Max needs at
        ' least one theme in the list.
        Dim id_max As Integer = (From c In m_thmSet.ThemeList Select c.ID).Max
        Dim new_id As Integer = id_max + 1
        m_thmSet.ThemeList.Add(New EditTheme(new_id, _
                NEW_THEME_DEFAULT_NAME))
        m_blnLoaded = False
        ' Rebinding with m_blnLoaded off keeps SetData from running midway. The next line's
        ' selection change then runs it once, saving the previous theme's edits and showing the
        ' new theme.
        CType(lbxTheme.DataSource, BindingSource).ResetBindings(False)
        m_blnLoaded = True
        lbxTheme.SelectedValue = new_id
    End Sub
    ''' <summary>
    ''' テーマ削除　ボタン　クリク
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdDelTheme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelTheme.Click
        Dim theme As EditTheme = lbxTheme.SelectedItem
        If theme Is Nothing OrElse theme.ID = 0 Then Exit Sub
        ' After removal, RestoreData in SetData finds no theme with the removed ID and exits, so
        ' the deleted theme's pending edits are dropped before the list is rebound.
        m_thmSet.ThemeList.Remove(theme)
        '各値を設定
        Call SetData()
    End Sub

    ''' <summary>
    ''' テーマ選択　リストボックス　選択中項目変更時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lbxTheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxTheme.SelectedIndexChanged
        '初期表示済の時
        If m_blnLoaded Then
            '各値を設定
            Call SetData()
        End If
    End Sub
    ''' <summary>
    ''' 各値をコントロールに設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetData(Optional ByVal blnRestore As Boolean = True)
        '元のデータを復元
        If blnRestore Then Call RestoreData()
        '一覧の再表示（Mono では再表示で選択変更イベントが起き、選択も外れる：その間は SetData を呼ばず、選択を戻す）
        Dim blnLoaded As Boolean = m_blnLoaded
        m_blnLoaded = False
        CType(lbxTheme.DataSource, BindingSource).ResetBindings(False)
        ' Puts the list selection back on the BindingSource position after the reset.
        lbxTheme.SelectedIndex = CType(lbxTheme.DataSource, BindingSource).Position
        m_blnLoaded = blnLoaded
        ' SetData needs a selected theme; with an empty list, theme is Nothing and the next line
        ' fails.
        Dim theme As EditTheme = lbxTheme.SelectedItem

        txtTheme.Text = theme.Name
        Dim outline As RefClaimInfo = theme("OUTLINE")
        SetControl(ctrOutline_Indep, outline.IndepPartList)
        chkNeedDepend_Outline.Checked = outline.NeedDependent
        ' Only the outline's dependent part is shown with True for blnNeedParentNoInfo; the form's
        ' dependent part uses the default False.
        SetControl(ctrOutline_Dep, outline.DepPartList, True)
        Dim form As RefClaimInfo = theme("FORM")
        SetControl(ctrForm_Indep, form.IndepPartList)
        SetControl(ctrForm_Dep, form.DepPartList)
        Dim sum As RefClaimInfo = theme("SUMMARY")
        SetControl(ctrSummary, sum.IndepPartList)
        Dim field As RefClaimInfo = theme("FIELD")
        SetControl(ctrField, field.IndepPartList)
        Dim back As RefClaimInfo = theme("BACKGROUND")
        SetControl(ctrBackground, back.IndepPartList)
        ' Recorded so that the next RestoreData writes the controls back into this theme.
        m_intPrevSelectedID = Me.lbxTheme.SelectedValue
        '活性・非活性制御
        CtrlEnabled()
    End Sub
    ''' <summary>
    ''' 各値をコントロールに設定
    ''' </summary>
    ''' <param name="ctr">コントロール</param>
    ''' <param name="lstPart">表示データ</param>
    ''' <param name="blnNeedParentNoInfo">「請求項0」が必要？</param>
    ''' <remarks></remarks>
    Private Sub SetControl(ByVal ctr As ctrEditTheme_CW, _
                           ByVal lstPart As List(Of SentencePart), _
                           Optional ByVal blnNeedParentNoInfo As Boolean = False)
        ' Each control is registered once, the first time it is filled, so RestoreData calls
        ' Restore on it exactly once. Before the first SetData the list is Nothing and RestoreData
        ' does nothing.
        If m_lstCtr Is Nothing Then m_lstCtr = New List(Of ctrEditTheme_CW)
        If Not m_lstCtr.Contains(ctr) Then
            m_lstCtr.Add(ctr)
        End If
        ctr.SetControl(lstPart, blnNeedParentNoInfo)
    End Sub
    ''' <summary>
    ''' 格納用項目に格納
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RestoreData()
        If m_lstCtr Is Nothing Then Exit Sub
        Dim theme As EditTheme = _
            (From c In m_thmSet.ThemeList Where c.ID = m_intPrevSelectedID).FirstOrDefault
        If theme Is Nothing Then Exit Sub

        ' The name is trimmed before being stored, so surrounding blanks typed in txtTheme are not
        ' saved.
        theme.Name = Trim(txtTheme.Text)
        Dim outline As RefClaimInfo = theme("OUTLINE")
        outline.NeedDependent = chkNeedDepend_Outline.Checked

        For Each ctr As ctrEditTheme_CW In m_lstCtr
            ctr.Restore()
        Next
    End Sub
    ''' <summary>
    ''' 保存ボタン　クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' OK saves to the current file and prompts for a name only when the set has none yet.
        If Not Check_Update() Then
        End If
    End Sub
    ''' <summary>
    ''' 別名で保存ボタン　クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        Call Check_Update(True)
    End Sub
    ''' <summary>
    ''' 確認の後保存処理
    ''' </summary>
    ''' <param name="blnSaveAs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Check_Update(Optional ByVal blnSaveAs As Boolean = False) As Boolean
        ' Runs SetData first so that edits still in the controls are written into the selected
        ' theme before the set is saved.
        Call SetData()
        Dim filename As String = m_thmSet.FileName
        Dim message As String
        If blnSaveAs OrElse filename = "" Then
            Using dlg As New SaveFileDialog
                dlg.Filter = FILE_DIALOG_FILTER_THEME
                dlg.FilterIndex = 1
                'ファイルダイアログの情報設定
                Call clsUtil_CW.SetFileDlg_FileInfo( _
                    filename, _
                    dlg, _
                    False)
                ' The save dialog always proposes NO_TITLE as the file name.
                dlg.FileName = NO_TITLE
                If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return False
                filename = dlg.FileName
            End Using
        End If
        ' Every theme is written with SUMMARY's NeedDependent forced to False, whatever it held
        ' before.
        For Each theme As EditTheme In m_thmSet.ThemeList
            Dim sum As RefClaimInfo = theme("SUMMARY")
            sum.NeedDependent = False
        Next
        message = m_thmSet.SaveXml(filename)

        ' A non-empty message from SaveXml is shown only as a warning. The snapshot and title are
        ' still updated, and True is returned.
        If Not message = "" Then
            clsPatStory_Msg_CW.ShowMsg(Me, _
                clsPatStory_Msg_CW.MSG_TYPE.WAR, _
                "确认", _
                message)
        End If

        Call SetCurrentTheme()
        Call SetTitle()
        Return True
    End Function
    ''' <summary>
    ''' Stores a copy of the set and the selected ID as the state FormClosing will hand to the
    ''' ribbon.
    ''' </summary>
    Private Sub SetCurrentTheme()
        m_thmOrg = m_thmSet.Copy()
        m_intOrgId = Me.lbxTheme.SelectedValue
    End Sub
    Private Sub SetTitle()
        ' Concatenating with "" turns a Nothing result into "". For example, FileName
        ' D:\t\base.txml gives FORM_TITLE + " - base.txml", and no file name gives FORM_TITLE + "
        ' - " + NO_TITLE.
        Dim filename As String = "" + System.IO.Path.GetFileName(m_thmSet.FileName)
        If filename = "" Then filename = NO_TITLE
        Me.Text = FORM_TITLE + " - " + filename
    End Sub

    Private Sub dlgEditThemeSetUp_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' However the form is closed, the ribbon receives m_thmOrg, so edits made after the last
        ' save or load are not passed on.
        m_rbn.ThemeSetting = m_thmOrg
        ' Also stores the snapshot's file name under EDIT_THEME_XML in m_htParaUser, then selects
        ' m_intOrgId in the ribbon's drop-down.
        m_htParaUser("EDIT_THEME_XML") = m_thmOrg.FileName
        m_rbn.SetEditThemeDropDown(Me.m_intOrgId)
    End Sub
End Class

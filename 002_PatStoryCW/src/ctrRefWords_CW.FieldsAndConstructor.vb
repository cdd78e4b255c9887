' Builds a Word task-pane control that lists sign/name word pairs in a grid and inserts or
' highlights them in the document while the user types or moves the cursor. The constructor stores
' the ribbon, start type and target range, then hands off to SetInit. The handlers here react to
' the pane being hidden, the selection moving, the control being disposed and the ribbon's
' sample-word setting changing. InsertNameByEnteredChar drives key-by-key insertion.
' SignName_Bakck carries one renamed pair through the grid, the filter list, the pair list and the
' ribbon's SignNameInfo2 object, in that order.
Imports Microsoft.Office.Interop.Word
Imports PatStoryCW.PatStoryCommon

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl


#Region "メンバー様数の定義 "

    '処理毎色変える関連


    Private m_ARY_COLOR2() As Microsoft.Office.Interop.Word.WdColor = {WdColor.wdColorYellow, _
                                                                       WdColor.wdColorTurquoise, _
                                                                       WdColor.wdColorPaleBlue, _
                                                                       WdColor.wdColorAqua, _
                                                                       WdColor.wdColorLightTurquoise, _
                                                                       WdColor.wdColorLightOrange, _
                                                                       WdColor.wdColorPlum, _
                                                                       WdColor.wdColorRed, _
                                                                       WdColor.wdColorPink, _
                                                                       WdColor.wdColorLavender, _
                                                                       WdColor.wdColorLime, _
                                                                       WdColor.wdColorLightGreen, _
                                                                       WdColor.wdColorSeaGreen, _
                                                                       WdColor.wdColorGray40}

    Private m_intColorIndex As Integer = 0
    ''' <summary>
    ''' Keyed by Word Range and holding a WdColorIndex per range, so each entry pairs a document
    ''' range with a highlight index.
    ''' </summary>
    Private m_dicOldHighlight As Dictionary(Of Microsoft.Office.Interop.Word.Range, Microsoft.Office.Interop.Word.WdColorIndex) = New Dictionary(Of Microsoft.Office.Interop.Word.Range, Microsoft.Office.Interop.Word.WdColorIndex)

    ''' <summary>
    ''' Maps a word string to a WdColorIndex.
    ''' </summary>
    Private m_dicWordColor As Dictionary(Of String, Microsoft.Office.Interop.Word.WdColorIndex) = New Dictionary(Of String, Microsoft.Office.Interop.Word.WdColorIndex)

#End Region

#Region "プロパティー定義"

    Private m_blnGridSetting As Boolean = True

    Private m_BtnOffColor As Color = Color.LightGray

    Private m_BtOnkColor As Color = Color.LightBlue


    Private m_blnDebugMode As Boolean = False
#End Region

#Region "プロパティー定義"

    ''' <summary>初回ロード済み：初回表示時にロードするため</summary>
    Private m_blnLoaded As Boolean = False

    ''' <summary>操作パネルを取得してみる</summary>
    Private m_cp As Microsoft.Office.Tools.CustomTaskPane = Nothing

    ''' <summary>記号名称のコピー</summary>
    Private m_lstSignNamePair As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))

    Private m_lstSignNameCopy As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))

    Private m_blnEnterEditing As Boolean = False

    Private m_blnEnterPrevious As Boolean = True

#End Region


#Region "挿入中ワード用"

    Private m_blnGridEditing As Boolean = False
    Private m_blnHitInsTarget As Boolean = False
    Private m_blnIsSignNameInsMode As Boolean = False

    Private m_blnLastPartWordTesting As Boolean = False
#End Region


    ''' <summary>取得PatStoryCW内で使われているペアのリスト</summary>
    Private m_lstSignPairXml As List(Of SignPair) = New List(Of SignPair)

    Private m_intLast As Integer = 0

    Private m_strFilePath As String = ""
    Private m_EX_file As String = "Excel_copy"

    Private m_lstALLName_Filter As List(Of SignPair) = New List(Of SignPair)

#Region "メンバー様数の定義 "
    ''' <summary>
    ''' True only when the task pane exists, is visible and the use-insert-word box is ticked; a
    ''' pane that is missing or hidden turns insertion off whatever the box says.
    ''' </summary>
    Public ReadOnly Property AllowInsertWord() As Boolean
        Get
            If m_cp Is Nothing OrElse Not m_cp.Visible OrElse Not chkUseInsertWord.Checked Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property SignNamePairList() As List(Of KeyValuePair(Of String, String))
        Get
            Return m_lstSignNamePair
        End Get
    End Property

    ''' <summary>
    ''' Reports the size of the filter list, which SignName_Bakck edits in place and never grows or
    ''' shrinks.
    ''' </summary>
    Public ReadOnly Property ALLName_Filter_Count() As Integer
        Get
            Return m_lstALLName_Filter.Count
        End Get
    End Property
#End Region

#Region "イベントハンドラ"

    Public Sub New(ByVal rbn As rbnCW, ByVal oWin As Microsoft.Office.Interop.Word.Window, ByVal srType As rbnCW.START_R_TYPE, ByVal rngTarget As Microsoft.Office.Interop.Word.Range, ByVal lstWord As List(Of String))

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_rbn = rbn

        ' The start type and target range are kept so rbnCW_SampleWordConfigChanged can later
        ' rebuild the list with the same arguments.
        m_srType = srType

        m_rngSelect = rngTarget

        ' m_rbn, m_srType and m_rngSelect are assigned before SetInit runs, so they already hold
        ' the constructor arguments when it is called.
        Me.SetInit(oWin, lstWord)

    End Sub


    ''' <summary>
    ''' 操作パネルが非表示になった場合に
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' 履歴  :2014/05/01  新規作成<br />
    ''' </remarks>
    Private Sub cp_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Parameters are reset on every visibility change, whether the pane is being shown or
            ' hidden.
            Call Me.ResetPara()

            ' Highlights are cleared only when the pane becomes hidden and the keep-highlight box
            ' is unticked.
            If Not Me.m_cp.Visible AndAlso Not Me.chkKeepHilight.Checked Then
                Call Me.subHighlight_AllClear()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrRefWords_CW.cp_VisibleChanged", ex)
        End Try
    End Sub


    ''' <summary>
    ''' 文字路選択イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' 履歴  :2014/05/01  新規作成<br />
    ''' </remarks>
    Private Sub doc_SelectionChange(ByVal sender As Object, ByVal e As Microsoft.Office.Tools.Word.SelectionEventArgs)

        If Not Me.AllowInsertWord Then
            Exit Sub
        End If

        With Me.m_oWin

            ' Selection changes while the primary header or current-page header is being edited
            ' are ignored, so cursor watching applies only outside those header views.
            If .ActivePane.View.SeekView = WdSeekView.wdSeekPrimaryHeader OrElse _
                .ActivePane.View.SeekView = WdSeekView.wdSeekCurrentPageHeader Then
                Exit Sub
            End If
        End With

        Call WriteDebugLog("doc_SelectionChange", "カーソル位置確認")

        ' While m_blnLastPartWordTesting is set, selection changes are logged but WatchCursorPos
        ' is not called.
        If Not m_blnLastPartWordTesting Then
            Me.WatchCursorPos()
        End If

    End Sub

    ''' <summary>
    ''' コントローラーが破棄された場合に
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' 履歴  :2014/05/01  新規作成<br />
    ''' </remarks>
    Private Sub ctrRefWords_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        ' If removing the document handler throws, the error is swallowed so the unhooks below
        ' still run.
        Try
            RemoveHandler Me.m_doc.SelectionChange, AddressOf Me.doc_SelectionChange

        Catch ex As Exception

        End Try

        ' InterceptKeys and rbnCW events are reached through their type names, not through an
        ' instance, so they must be unhooked here or they would keep calling into this disposed
        ' control.
        RemoveHandler InterceptKeys.EnterKeyPressed, AddressOf app_EnterKeyPressed
        RemoveHandler InterceptKeys.OtherKeyPressed, AddressOf app_OtherKeyPressed

        RemoveHandler rbnCW.SampleWordConfigChanged, AddressOf Me.rbnCW_SampleWordConfigChanged

    End Sub


    ''' <summary>
    ''' リボンから：サンプル原稿が作成された場合にリスト構成をやり直す
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub rbnCW_SampleWordConfigChanged()

        Try
            ' Reading the window's document serves as a liveness check; if it throws, the handler
            ' removes itself and skips the refresh.
            Dim docTest = Me.m_oWin.Document

        Catch ex As Exception
            RemoveHandler rbnCW.SampleWordConfigChanged, AddressOf Me.rbnCW_SampleWordConfigChanged
            Exit Sub
        End Try

        ' The last argument is True on this ribbon-driven refresh, which reuses the start type and
        ' range stored by the constructor.
        RefreshList(m_srType, m_rngSelect, True)
    End Sub


#End Region


    ''' <summary>
    ''' 入力された英数字・記号からワードを挿入する
    ''' </summary>
    ''' <remarks>
    ''' 英数字を入力している間に順次検索、
    ''' 一覧内に存在するレベルまで絞込み、その内容にある最初の一文字が入力されたらその先頭のものを挿入する
    ''' </remarks>
    ''' <history>
    ''' 2014/09/16  新規作成
    ''' </history>
    Public Sub InsertNameByEnteredChar()

        ' Insertion is attempted only when IsKeyPressedEventAvailable agrees.
        If Not IsKeyPressedEventAvailable() Then
            Exit Sub
        End If

        Me.InsertKeyWord(True)

    End Sub

    ''' <summary>
    ''' Replaces the old pair kvpOrg with kvpNew in the grid, the filter list, m_lstSignNamePair and
    ''' snInfo.
    ''' </summary>
    Public Sub SignName_Bakck(ByVal snInfo As rbnCW.SignNameInfo2, ByVal kvpOrg As KeyValuePair(Of String, String), ByVal kvpNew As KeyValuePair(Of String, String))

        Dim indexFilter As Integer

        'キーワード一覧から変更前のデータを取常除く
        Dim wkDr = New With {.ary = kvpOrg}

        Dim strSearchSign As String
        Dim strSearchWord As String
        Dim strSign As String
        Dim strWord As String

        strSearchSign = wkDr.ary.Key
        strSearchWord = wkDr.ary.Value

        strSign = kvpNew.Key
        strWord = kvpNew.Value

        'グリッド内の名称を変更後の名称に変える
        For intRow As Integer = 0 To dgvWord.Rows.Count - 1

            ' Matching is by name only, so every row showing the old word is renamed and flagged
            ' as edited, whatever its sign.
            If dgvWord(COL_NAME.Index, intRow).Value = strSearchWord Then
                dgvWord(COL_NAME.Index, intRow).Value = strWord
                dgvWord(COL_BASE_NAME.Index, intRow).Value = strWord
                dgvWord(COL_EDITED.Index, intRow).Value = True
            End If
        Next

        Dim rowIndex As Integer

        Dim lstRowIndex As List(Of Integer) = New List(Of Integer)

        For rowIndex = 0 To dgvWord.Rows.Count - 1

            ' After renaming, more than one row can hold the same new sign and name; each of these
            ' is flagged and its index collected.
            If dgvWord(COL_NAME.Index, rowIndex).Value = strWord AndAlso dgvWord(COL_SIGN.Index, rowIndex).Value = strSign Then
                dgvWord(COL_EDITED.Index, rowIndex).Value = True
                lstRowIndex.Add(rowIndex)
            End If

        Next

        If lstRowIndex.Count > 0 Then

            rowIndex = lstRowIndex.Count - 1

            ' Rows are removed from the last collected index down to index 1, so the first match
            ' stays. Going back to front keeps the lower indices valid. For example, matches at
            ' rows 2, 5 and 8 remove row 8, then row 5, and keep row 2.
            While rowIndex >= 1
                Dim i = lstRowIndex(rowIndex)

                dgvWord.Rows.RemoveAt(i)

                rowIndex -= 1
            End While

        End If


        ' The filter entry is found by the old sign and the old name together, unlike the grid
        ' pass, which matched by name alone.
        indexFilter = m_lstALLName_Filter.FindIndex( _
                New Predicate(Of SignPair)(Function(y As SignPair) y.m_strSign = strSearchSign AndAlso y.m_strName = strSearchWord))


        ' When no filter entry holds the old pair, the filter list is left as it is. A matching
        ' entry gets its check flag set.
        If indexFilter = -1 Then

        Else
            m_lstALLName_Filter(indexFilter).m_strSign = strSign
            m_lstALLName_Filter(indexFilter).m_strName = strWord
            m_lstALLName_Filter(indexFilter).m_blnChk = True

        End If

        ' The same old-to-new replacement is applied to the sign/name pair list exposed through
        ' SignNamePairList.
        Me.EditSignNameList(m_lstSignNamePair, wkDr.ary, kvpNew)


        ' A new pair whose sign and word are both empty is not added to snInfo, but the old pair
        ' is still removed below.
        If strSign = "" AndAlso strWord = "" Then

        Else
            snInfo.subSignNameAdd2(strSign, strWord)
        End If

        ' The old pair is deleted from snInfo after the new one is added, whether or not an add
        ' took place.
        snInfo.subSignNameInfoDEL(wkDr.ary)

        ' Gets the old and new words so the delete/replace change can be applied last, after all
        ' the lists above are updated.
        Me.subDelReplace_Change(snInfo, strSearchWord, strWord)

    End Sub

End Class

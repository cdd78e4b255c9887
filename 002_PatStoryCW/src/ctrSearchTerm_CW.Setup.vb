' Hosts a search panel for concept terms, examples and term definitions as a Word custom task pane
' tied to one document window. SetInit runs first: it stores the ribbon and window, creates and
' docks the pane, and removes the pane when the document shuts down. It then fills the
' search-field combo boxes on three tabs, binds the paste-target list and picks the starting tab.
' GetSuperLowTable builds the SQL for the super/low concept table and hands it to the database
' layer together with m_oWin. SetCopyText collects the selected grid cell texts into
' m_strSelectedText, which decides whether cmdSet is enabled.
Imports System.Text
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Word
Imports PatStoryCW.clsPatStoryCW_BL

Imports PatStoryCW.AddInDB_BL_CW
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStoryCW_DB

Partial Public Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

    'ComboBoxのALL値

    'CBOのKEY

    '設定欄に表示するためにグリッドから設定した内容を選択する変数

    '作業ウィンドウ
    Private m_cp As Microsoft.Office.Tools.CustomTaskPane = Nothing

    'Wordの操作に使用する変数
    '文章内の図形や枠を操作するためのクラス


#Region "初期設定"
    ''' <summary>
    ''' Must run before the control is used, because every other method here reads m_oWin, m_rbn or
    ''' m_cp. The Try has no Catch, so an exception reaches the caller, but the Finally still marks
    ''' the control initialized and syncs the paste-target panel.
    ''' </summary>
    Private Sub SetInit(rbn As rbnCW, oWin As Microsoft.Office.Interop.Word.Window)
        Dim oDoc As Microsoft.Office.Interop.Word.Document
        Dim oDocHost As Microsoft.Office.Tools.Word.Document
        Dim dtFormInfo As DataTable
        Dim dvFormInfo As DataView
        Dim strWork As String
        Dim m_strParaUser As String
        Dim intParaUser As Integer
        Dim enmSearchType As SEARCH_TYPE
        Dim tpgSelected As System.Windows.Forms.TabPage

        Try
            Me.m_rbn = rbn
            Me.m_oWin = oWin
            ' The control stays hidden while the pane is created, and is shown only after the pane
            ' itself is visible.
            Me.Visible = False

            '操作パネルの作成
            Dim thisAddin As PatStoryCW.ThisAddIn_CW
            thisAddin = Globals.ThisAddIn_CW
            ' Adding the pane with m_oWin as its window makes it appear only in that Word window,
            ' not in every open window.
            m_cp = thisAddin.CustomTaskPanes.Add(Me, "用语例文的检索", m_oWin)
            m_cp.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight
            m_cp.Visible = True
            Me.Visible = True
            ' The width is applied after the pane becomes visible, and docking is limited to the
            ' left or right side so this width keeps its meaning.
            m_cp.Width = 530
            m_cp.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoHorizontal

            ''文章が閉じらた時に一緒にコントロールも閉じます
            oDoc = Me.m_oWin.Document
            ' Handling Shutdown on the VSTO host object lets CloseCtrl remove the pane when its
            ' document closes, so no pane is left without a document.
            oDocHost = Globals.Factory.GetVstoObject(oDoc)
            AddHandler oDocHost.Shutdown, AddressOf Me.CloseCtrl
            ' wbWork is later passed to clsPatStoryCW_BL.PasteHtml as its working browser, so it
            ' needs this starting content before any paste.
            wbWork.DocumentText = My.Resources.edtmp ''見えなくてもいいユーザコントロールを作って、WebBrowserのtextを設定できるようにします。

            ' Keeps a wrapper around the native handle of the same Word window the pane is
            ' attached to.
            m_wWin = New WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

            ''SetToolTip
            tip.SetToolTip(Me.cmdSelectDB, TIP_SET_DATABASE)
            tip.SetToolTip(Me.cmdImportTermData, TIP_IMPORT_TERM_DATA)
            ' Each tooltip is formatted with the caption of its tab page, so buttons with the same
            ' role on different tabs name their own tab.
            tip.SetToolTip(Me.cmdSearch_SuperLow, clsUtil_CW.GetStringFormat(TIP_SEARCH, Me.tpgSuperLow.Text))
            tip.SetToolTip(Me.cmdSearch_Example, clsUtil_CW.GetStringFormat(TIP_SEARCH, Me.tpgExample.Text))
            tip.SetToolTip(Me.cmdSearch_Term, clsUtil_CW.GetStringFormat(TIP_SEARCH, Me.tpgTerm.Text))
            tip.SetToolTip(Me.cmdAdd_SuperLow, clsUtil_CW.GetStringFormat(TIP_ADD_TERM, Me.tpgSuperLow.Text))
            tip.SetToolTip(Me.cmdAdd_Example, clsUtil_CW.GetStringFormat(TIP_ADD_TERM, Me.tpgExample.Text))
            tip.SetToolTip(Me.cmdAdd_Term, clsUtil_CW.GetStringFormat(TIP_ADD_TERM, Me.tpgTerm.Text))
            tip.SetToolTip(Me.cmdEdit_SuperLow, clsUtil_CW.GetStringFormat(TIP_EDIT_TERM, Me.tpgSuperLow.Text))
            tip.SetToolTip(Me.cmdEdit_Example, clsUtil_CW.GetStringFormat(TIP_EDIT_TERM, Me.tpgExample.Text))
            tip.SetToolTip(Me.cmdEdit_Term, clsUtil_CW.GetStringFormat(TIP_EDIT_TERM, Me.tpgTerm.Text))
            tip.SetToolTip(Me.cmdDel_SuperLow, clsUtil_CW.GetStringFormat(TIP_DELETE_TERM, Me.tpgSuperLow.Text))
            tip.SetToolTip(Me.cmdDel_Example, clsUtil_CW.GetStringFormat(TIP_DELETE_TERM, Me.tpgExample.Text))
            tip.SetToolTip(Me.cmdDel_Term, clsUtil_CW.GetStringFormat(TIP_DELETE_TERM, Me.tpgTerm.Text))
            tip.SetToolTip(Me.cmdSet, clsUtil_CW.GetStringFormat(TIP_SET_TERM, Me.tpgTerm.Text))

            'DataGridのフォントを設定します
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(Me.dgvSuperLow)
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(Me.dgvExample)
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(Me.dgvTerm)
            Call clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(Me.dgvTerm_Low)
            'CBOの初期化を行ないます
            Call SetCboSearachItem_SuperLow()
            ' Grids are emptied and the count labels blanked, so the pane opens with no results
            ' shown.
            Me.dgvSuperLow.Rows.Clear()
            Me.lblCntSuperLow.Text = ""
            'CBOの初期化を行ないます
            Call SetCboSearachItem_Example()
            'CBOの初期化を行ないます
            Call SetCboSearachItem_Term()
            Me.dgvExample.Rows.Clear()
            Me.dgvTerm.Rows.Clear()
            Me.dgvTerm_Low.Rows.Clear()
            Me.lblCntExample.Text = ""
            Me.lblCntTerm.Text = ""

            ' Filtering and binding act on a copy, so the shared m_dtFormInfo table is left as it
            ' was.
            dtFormInfo = m_dtFormInfo.Copy()

            dvFormInfo = New DataView(dtFormInfo)
            ' Only rows whose GET_EXAMPLE matches the string form of True stay in the list.
            dvFormInfo.RowFilter = "GET_EXAMPLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
            Me.cboPasteTarget.DataSource = dvFormInfo
            Me.cboPasteTarget.DisplayMember = "SHORT_NAME"
            Me.cboPasteTarget.ValueMember = CBO_ID_KEY

            '現在選択している段落が属する項目を探し、そのIDを選択
            strWork = GetItemIDByCarret(m_oWin)
            ' If the item at the caret is not in the filtered list, SelectedValue finds nothing
            ' and SelectedIndex stays below zero, so the first entry is chosen instead.
            Me.cboPasteTarget.SelectedValue = strWork
            If Me.cboPasteTarget.SelectedIndex < 0 Then
                Me.cboPasteTarget.SelectedIndex = 0
            End If

            enmSearchType = SEARCH_TYPE.Example
            ' Prefixing "" turns a missing setting into an empty string. TryParse then fails and
            ' the Example tab remains the default.
            m_strParaUser = "" & m_htParaUser("DEFAULT_SEARCH_TAB")
            intParaUser = 0
            If Integer.TryParse(m_strParaUser, intParaUser) Then
                enmSearchType = CType(intParaUser, SEARCH_TYPE)
            End If

            ' Any parsed number that is neither SuperLow nor Term, such as a value from a removed
            ' tab, falls through to the Example tab.
            Select Case enmSearchType
                Case SEARCH_TYPE.SuperLow
                    tpgSelected = Me.tpgSuperLow
                Case SEARCH_TYPE.Term
                    tpgSelected = Me.tpgTerm
                Case Else
                    tpgSelected = Me.tpgExample
            End Select
            Me.tabSearch.SelectedTab = tpgSelected

        Finally
            Me.m_blnInitalized = True
            Call SetrdoSelectEnabled()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Thin wrapper that passes this pane's Word window, work browser and ribbon to the
    ''' business-layer paste routine, so callers only supply the HTML and target options.
    ''' </summary>
    Public Sub PasteHtml(strHtml As String, blnAddTargetItem As Boolean,
                         Optional strTargetID As String = "",
                         Optional blnRemoveSign As Boolean = False)

        clsPatStoryCW_BL.PasteHtml(
                    m_oWin, Me.wbWork, strHtml, blnAddTargetItem,
                    m_rbn, strTargetID, blnRemoveSign)
    End Sub


    ''' <summary>
    ''' 上下概念用語を検索し、その結果を返します
    ''' </summary>
    ''' <param name="strWhere">条件</param>
    ''' <param name="blnAddLower"></param>
    ''' <param name="blnCheckLimit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSuperLowTable(Optional strWhere As String = "",
                                     Optional blnAddLower As Boolean = True,
                                     Optional blnCheckLimit As Boolean = False) As DBResult
        ' Builds one SQL string. The base SELECT returns matching, undeleted rows of T_SUPER_LOW.
        ' When blnAddLower is set, four UNION branches add rows linked below a matched row, each
        ' labelled with the top row's WORD_SUPER in WORD_SUPER_DISP.
        Dim objPara As ParaInfo
        Dim sbSQL As StringBuilder

        sbSQL = New System.Text.StringBuilder

        ' The builder is new, so clearing it changes nothing; the query always starts empty.
        sbSQL.Remove(0, sbSQL.Length)

        sbSQL.Append(" SELECT")
        sbSQL.Append(" WORD_SUPER")
        sbSQL.Append(",WORD_LOW")

        sbSQL.Append(",WORD_SUPER AS WORD_SUPER_DISP")
        sbSQL.Append(",WORD_LOW AS WORD_LOW_DISP")
        sbSQL.Append(",WORD_NOTE")

        sbSQL.Append(" FROM T_SUPER_LOW")

        sbSQL.Append(" WHERE ")

        ' The search condition is applied with no alias prefix in the base query. The DELETE_FLG
        ' filter is always appended, so the WHERE clause is never empty, even when strWhere is
        ' blank.
        If strWhere <> "" Then
            sbSQL.Append(GetWhereInSuperLowAlias(strWhere, "", "") & " AND ")
        End If

        sbSQL.Append("DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

        '下位概念として向う場合
        If blnAddLower Then

            '下位概念を持つ下位概念が存在する場合、そこに下位概念用語が存在しないと下位概念は非表示にされてしまうため
            '下位概念用語が存在するものを再帰的に列挙する。
            '大概２層もあればまず足りる。（自己結合は所詮一行前の行にしか行えないため）
            sbSQL.Append(" UNION")
            ' Second level: b is a row whose WORD_SUPER equals a's WORD_LOW. For rows (X,Y) and
            ' (Y,Z), this branch returns WORD_SUPER Y and WORD_LOW Z, with WORD_SUPER_DISP X, so Z
            ' is listed under X.
            sbSQL.Append(" SELECT")
            sbSQL.Append(" b.WORD_SUPER")
            sbSQL.Append(",b.WORD_LOW")

            sbSQL.Append(",a.WORD_SUPER AS WORD_SUPER_DISP")
            sbSQL.Append(",b.WORD_LOW AS WORD_LOW_DISP")
            sbSQL.Append(",b.WORD_NOTE")

            sbSQL.Append(" FROM T_SUPER_LOW b")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW a")
            sbSQL.Append(" ON b.WORD_SUPER = a.WORD_LOW")

            sbSQL.Append(" WHERE ")

            If strWhere <> "" Then
                ' The same condition is rebuilt with the a. and b. prefixes, so the search applies
                ' across the top row and the returned row of the chain.
                sbSQL.Append(GetWhereInSuperLowAlias(strWhere, "a.", "b.") & " AND ")
            End If

            ' Every row in the chain must be undeleted. One deleted link hides all rows below it
            ' in this branch.
            sbSQL.Append(" a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

            sbSQL.Append(" UNION")
            ' Third level: one more self-join adds c under b. For (X,Y), (Y,Z) and (Z,W), the row
            ' (Z,W) is returned with WORD_SUPER_DISP X.
            sbSQL.Append(" SELECT")
            sbSQL.Append(" c.WORD_SUPER")
            sbSQL.Append(",c.WORD_LOW")

            sbSQL.Append(",a.WORD_SUPER AS WORD_SUPER_DISP")
            sbSQL.Append(",c.WORD_LOW AS WORD_LOW_DISP")
            sbSQL.Append(",c.WORD_NOTE")

            sbSQL.Append(" FROM (T_SUPER_LOW c")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW b")
            sbSQL.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW a")
            sbSQL.Append(" ON b.WORD_SUPER = a.WORD_LOW")

            sbSQL.Append(" WHERE ")

            If strWhere <> "" Then
                sbSQL.Append(GetWhereInSuperLowAlias(strWhere, "a.", "c.") & " AND ")
            End If

            sbSQL.Append(" a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND c.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

            sbSQL.Append(" UNION")
            ' Fourth level: d under c, with the same pattern of one extra join and one extra
            ' DELETE_FLG test.
            sbSQL.Append(" SELECT")
            sbSQL.Append(" d.WORD_SUPER")
            sbSQL.Append(",d.WORD_LOW")

            sbSQL.Append(",a.WORD_SUPER AS WORD_SUPER_DISP")
            sbSQL.Append(",d.WORD_LOW AS WORD_LOW_DISP")
            sbSQL.Append(",d.WORD_NOTE")

            sbSQL.Append(" FROM ((T_SUPER_LOW d")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW c")
            sbSQL.Append(" ON d.WORD_SUPER = c.WORD_LOW)")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW b")
            sbSQL.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW a")
            sbSQL.Append(" ON b.WORD_SUPER = a.WORD_LOW")

            sbSQL.Append(" WHERE ")

            If strWhere <> "" Then
                sbSQL.Append(GetWhereInSuperLowAlias(strWhere, "a.", "d.") & " AND ")
            End If

            sbSQL.Append(" a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND c.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND d.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

            sbSQL.Append(" UNION")
            ' Fifth level: e under d. Chains longer than five rows from a are not returned by this
            ' query.
            sbSQL.Append(" SELECT")
            sbSQL.Append(" e.WORD_SUPER")
            sbSQL.Append(",e.WORD_LOW")

            sbSQL.Append(",a.WORD_SUPER AS WORD_SUPER_DISP")
            sbSQL.Append(",e.WORD_LOW AS WORD_LOW_DISP")
            sbSQL.Append(",e.WORD_NOTE")

            sbSQL.Append(" FROM (((T_SUPER_LOW e")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW d")
            sbSQL.Append(" ON e.WORD_SUPER = d.WORD_LOW)")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW c")
            sbSQL.Append(" ON d.WORD_SUPER = c.WORD_LOW)")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW b")
            sbSQL.Append(" ON c.WORD_SUPER = b.WORD_LOW)")
            sbSQL.Append(" INNER JOIN T_SUPER_LOW a")
            sbSQL.Append(" ON b.WORD_SUPER = a.WORD_LOW")

            sbSQL.Append(" WHERE ")

            If strWhere <> "" Then
                sbSQL.Append(GetWhereInSuperLowAlias(strWhere, "a.", "e.") & " AND ")
            End If

            sbSQL.Append(" a.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND b.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND c.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND d.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))
            sbSQL.Append(" AND e.DELETE_FLG " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(False), False))

            ' UNION removes rows that several branches produce in the same form. Sorting by the
            ' display columns groups every lower row under the top term it was reached from.
            sbSQL.Append(" ORDER BY WORD_SUPER_DISP,WORD_LOW_DISP")
        Else

            ' With no lower levels, WORD_SUPER_DISP equals WORD_SUPER, so sorting by the raw
            ' columns gives the same order as the display columns.
            sbSQL.Append(" ORDER BY WORD_SUPER,WORD_LOW")
        End If

        ' The finished SQL and the CHECK_LIMIT flag, as its string form, are sent as one select
        ' request. The result is run in the context of this pane's window.
        objPara = New ParaInfo
        objPara.Type = REQ_TYPE.SelectSQL
        objPara.AddPara("SQL", sbSQL.ToString)
        objPara.AddPara("CHECK_LIMIT", clsUtil_CW.ConvBlnToStr(blnCheckLimit))

        Return clsPatStoryCW_DB.GetDBResult(objPara, m_oWin)

    End Function

#Region "コントロールの初期設定"

    ''' <summary>
    ''' Called from the document Shutdown handler set up in SetInit. It removes this control's pane
    ''' from the add-in's pane collection.
    ''' </summary>
    Private Sub CloseCtrl()
        Dim thisAddin As PatStoryCW.ThisAddIn_CW
        thisAddin = Globals.ThisAddIn_CW
        thisAddin.CustomTaskPanes.Remove(m_cp)
    End Sub

    ''' <summary>
    ''' 上下概念検索のCBOSの設定を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCboSearachItem_SuperLow()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cbo As System.Windows.Forms.ComboBox

        ' Values carry a {SUPER} or {LOW} prefix before the column name, and the last row uses
        ' ALL_KEY as the all-fields choice.
        dt = New DataTable

        dt.Columns.Add(CBO_ID_KEY, GetType(System.String))
        dt.Columns.Add(CBO_TEXT_KEY, GetType(System.String))

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "{SUPER}WORD_SUPER"
        dr(CBO_TEXT_KEY) = SUPER_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "{LOW}WORD_LOW"
        dr(CBO_TEXT_KEY) = "下位概念"
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "{LOW}WORD_NOTE"
        dr(CBO_TEXT_KEY) = NOTE_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = ALL_KEY
        dr(CBO_TEXT_KEY) = ALL_NAME
        dt.Rows.Add(dr)

        dt.AcceptChanges()

        ' Each of the two field combos gets its own copy of the table, so their selections move
        ' independently. Combo 1 starts on the super entry and combo 2 on the low entry, because
        ' SelectedIndex is ii - 1.
        For ii As Integer = 1 To 2

            cbo = DirectCast(Me.gbxSuperLow.Controls("cboSearachItem" & ii & "_SuperLow"), System.Windows.Forms.ComboBox)
            cbo.DataSource = Nothing
            cbo.Items.Clear()
            cbo.DataSource = dt.Copy
            cbo.DisplayMember = CBO_TEXT_KEY
            cbo.ValueMember = CBO_ID_KEY
            cbo.SelectedIndex = ii - 1

            ' The matching AND/OR combo gets its two items and starts on AND.
            cbo = DirectCast(Me.gbxSuperLow.Controls("cboAndOr" & ii & "_SuperLow"), System.Windows.Forms.ComboBox)
            cbo.Items.Add("AND")
            cbo.Items.Add("OR")
            cbo.SelectedIndex = 0
        Next

    End Sub

    ''' <summary>
    ''' 例検索のCBOSの設定を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCboSearachItem_Example()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cbo As System.Windows.Forms.ComboBox

        ' Field list for the example tab: title, sentence, and the all-fields entry.
        dt = New DataTable

        dt.Columns.Add(CBO_ID_KEY, GetType(System.String))
        dt.Columns.Add(CBO_TEXT_KEY, GetType(System.String))

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "EX_TITLE"
        dr(CBO_TEXT_KEY) = METHOD_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "EX_SENTENCE"
        dr(CBO_TEXT_KEY) = EXAMPLE_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = ALL_KEY
        dr(CBO_TEXT_KEY) = ALL_NAME
        dt.Rows.Add(dr)

        dt.AcceptChanges()

        ' Two field combos, each bound to its own copy. Combo 1 defaults to EX_TITLE and combo 2
        ' to EX_SENTENCE.
        For ii As Integer = 1 To 2

            cbo = DirectCast(Me.gbxExample.Controls("cboSearachItem" & ii & "_Example"), System.Windows.Forms.ComboBox)
            cbo.DataSource = Nothing
            cbo.Items.Clear()
            cbo.DataSource = dt.Copy
            cbo.DisplayMember = CBO_TEXT_KEY
            cbo.ValueMember = CBO_ID_KEY
            cbo.SelectedIndex = ii - 1

            cbo = DirectCast(Me.gbxExample.Controls("cboAndOr" & ii & "_Example"), System.Windows.Forms.ComboBox)
            cbo.Items.Add("AND")
            cbo.Items.Add("OR")
            cbo.SelectedIndex = 0
        Next

    End Sub

    ''' <summary>
    ''' 用語定型検索のCBOSの設定を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCboSearachItem_Term()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cbo As System.Windows.Forms.ComboBox

        ' Field list for the term tab: word, meaning, example sentence, low concept, note, and the
        ' all-fields entry.
        dt = New DataTable

        dt.Columns.Add(CBO_ID_KEY, GetType(System.String))
        dt.Columns.Add(CBO_TEXT_KEY, GetType(System.String))

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "TERM_WORD"
        dr(CBO_TEXT_KEY) = TERM_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "TERM_MEAN"
        dr(CBO_TEXT_KEY) = MEAN_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "EX_SENTENCE"
        dr(CBO_TEXT_KEY) = EXAMPLE_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "WORD_LOW"
        dr(CBO_TEXT_KEY) = "下位概念"
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = "WORD_NOTE"
        dr(CBO_TEXT_KEY) = NOTE_NAME
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr(CBO_ID_KEY) = ALL_KEY
        dr(CBO_TEXT_KEY) = ALL_NAME
        dt.Rows.Add(dr)

        dt.AcceptChanges()

        ' Three field combos here, defaulting in order to TERM_WORD, TERM_MEAN and EX_SENTENCE,
        ' each with its own AND/OR combo starting on AND.
        For ii As Integer = 1 To 3

            cbo = DirectCast(Me.gbxTerm.Controls("cboSearachItem" & ii & "_Term"), System.Windows.Forms.ComboBox)
            cbo.DataSource = Nothing
            cbo.Items.Clear()
            cbo.DataSource = dt.Copy
            cbo.DisplayMember = CBO_TEXT_KEY
            cbo.ValueMember = CBO_ID_KEY
            cbo.SelectedIndex = ii - 1

            cbo = DirectCast(Me.gbxTerm.Controls("cboAndOr" & ii & "_Term"), System.Windows.Forms.ComboBox)
            cbo.Items.Add("AND")
            cbo.Items.Add("OR")
            cbo.SelectedIndex = 0
        Next

    End Sub

    ''' <summary>
    ''' Gridから選択行を取得する時の構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure GRID_DATA
        ''' <summary>
        ''' Holds one selected cell's position and text, so cells can be sorted by position before
        ''' their texts are joined.
        ''' </summary>
        Sub New(intColIdx As Integer, intRowIdx As Integer, strText As String)
            Me.ColIdx = intColIdx
            Me.RowIdx = intRowIdx
            Me.Text = strText
        End Sub
        ''' <summary>
        ''' グリッドの列番号
        ''' </summary>
        ''' <remarks></remarks>
        Public ColIdx As Integer
        ''' <summary>
        ''' グリッドの行番号
        ''' </summary>
        ''' <remarks></remarks>
        Public RowIdx As Integer
        ''' <summary>
        ''' セルのデータ
        ''' </summary>
        ''' <remarks></remarks>
        Public Text As String

    End Structure

    ''' <summary>
    ''' Gridのコピーを設定のテキストに設定します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCopyText(dgv As DataGridView)
        ' Rebuilds m_strSelectedText from scratch. It skips header cells (negative indexes) and
        ' empty cells, then joins the rest with "、". Cells B at (1,2), A at (0,5) and C at (1,0),
        ' given as (column,row), give "A、C、B". With no usable cell the text is empty and cmdSet is
        ' disabled.
        Dim aryList As List(Of GRID_DATA)

        aryList = New List(Of GRID_DATA)

        m_strSelectedText = ""

        For Each dgvc As DataGridViewCell In dgv.SelectedCells
            If dgvc.RowIndex >= 0 AndAlso dgvc.ColumnIndex >= 0 Then
                If ("" & dgvc.Value) <> "" Then
                    aryList.Add(New GRID_DATA(dgvc.ColumnIndex, dgvc.RowIndex, "" & dgvc.Value))
                End If
            End If
        Next

        ' SelectedCells order follows how the user selected them, so the cells are sorted column
        ' first, then row, to get a stable order.
        aryList = (From p In aryList Order By p.ColIdx, p.RowIdx).ToList

        For ii As Integer = 0 To aryList.Count - 1
            If m_strSelectedText <> "" Then
                m_strSelectedText &= "、"
            End If
            Me.m_strSelectedText &= aryList(ii).Text
        Next

        ' Must run after the text is rebuilt, because the button state depends only on
        ' m_strSelectedText.
        Call Me.SetTextCtrlEnabled()

    End Sub

    ''' <summary>
    ''' SetCopyText で選択された内容を再選択します
    ''' </summary>
    ''' <param name="selectedCells">SetCopyTextで設定された内容を格納している変数(Me.dgv.SelectedCells)</param>
    ''' <remarks></remarks>
    Private Sub ReSelectGridCells(selectedCells As IEnumerable(Of DataGridViewCell))
        ' Marks each given cell as selected again. Cells not in the list keep their current
        ' selection state.
        Dim dgv As DataGridView = Nothing
        For Each c As DataGridViewCell In selectedCells
            c.Selected = True
            dgv = c.DataGridView
        Next

    End Sub

    ''' <summary>
    ''' 設定ボタンの使用可・不可を設定します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTextCtrlEnabled()
        ' cmdSet is usable only when SetCopyText has gathered at least one non-empty cell.
        Dim blnEnabled As Boolean
        blnEnabled = m_strSelectedText <> ""
        Me.cmdSet.Enabled = blnEnabled
    End Sub

#End Region

#Region "コンボボックスの制御関係を行います"

    ''' <summary>
    ''' The paste-target panel is enabled only when rdoSelect_Pos_Last is checked. SetInit calls
    ''' this in its Finally, so the panel matches the radio button from the start.
    ''' </summary>
    Private Sub SetrdoSelectEnabled()
        Me.pnlPasteTarget.Enabled = Me.rdoSelect_Pos_Last.Checked
    End Sub


#End Region

End Class

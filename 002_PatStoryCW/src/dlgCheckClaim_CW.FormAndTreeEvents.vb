' Drives a claim-checking dialog that sits beside a Word document window. SetForm rebuilds the
' check results, shows the requested tab and moves the Word selection, and the event handlers
' react to tree clicks, grid clicks, tab changes and option toggles. Data flows from the document
' ranges in m_drg into a ClaimCheck instance cached in m_clmCheck, which the tree, word, batch and
' fluctuation tab builders then read. Shared flags gate the handlers: m_blnLoaded is set once the
' form has been shown, and m_blnDoubleClick links the mouse-down handler to the collapse handler.
Imports PatStory_Models
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports PatStoryCW.WordHanleUtility
Imports PatStoryCW.PatStoryCommon

Imports PatStoryCW.clsPatStoryCW_BL
Imports PatStoryCW.clsPatStory2BL_CW
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsUtil_CW
Imports Microsoft.Office.Interop


Partial Public Class dlgCheckClaim_CW
    Inherits Form


#Region " メソッド "
    ''' <summary>
    ''' Rebuilds the dialog for a page and claim while a wait window is shown. It hides the result
    ''' panels, optionally drops the cached ClaimCheck and recreates it when missing, rebuilds the
    ''' tabs, selects the tab for m_spg, then sets the Word selection. Exceptions go back to the
    ''' caller, but Finally still closes the wait window, re-attaches the Shutdown handler and sets
    ''' the status labels. lst holds claim numbers whose dependency roots are looked up; an
    ''' intBeginingClaimNo of 0 means it is derived from that list.
    ''' </summary>
    Public Sub SetForm(ByVal spg As SHOW_PAGE, ByVal intClaimNo As Integer, ByVal lst As List(Of Integer),
                       Optional ByVal intBeginingClaimNo As Integer = 0,
                       Optional ByVal blnRefresh As Boolean = True)
        Dim frm As frmWait_CW
        Dim blnTreeChange As Boolean = False
        Dim lstDep As List(Of Integer)
        Dim intClaimNoFind As Integer
        Dim i As Integer

        ' Update forces the wait window to paint before the long work below blocks the UI thread.
        frm = New frmWait_CW(Me)
        frm.ShowMsg("处理中．．．", True)
        frm.Update()

        Try
            'フォームの表示/非表示のコントロール

            m_blnShowTree = False
            m_blnNoClaimData = False

            m_intScrollPos = 0

            lblTreeMsg.Text = TEXT_LABEL_MSG_CHECK_CLAIM
            lblWordsMsg.Text = TEXT_LABEL_MSG_CHECK_CLAIM
            pnlClaimTree.Visible = False
            spcClaimPnl.Visible = False
            pnlErr_Title.Visible = False
            tabCheckWordsEtc.Visible = False
            lblTreeMsg.Visible = True
            lblWordsMsg.Visible = True
            ' Repaints the form with the result panels hidden and the checking labels showing
            ' before the slow recomputation starts.
            Me.Update()

            'キャッシュクリアのため
            If blnRefresh Then
                m_clmCheck = Nothing
            End If
            ' NoChange keeps whichever page was shown before.
            If Not spg = dlgCheckClaim_CW.SHOW_PAGE.NoChange Then
                m_spg = spg
            End If
            ' A zero or negative claim number keeps the current claim, falling back to claim 1 if
            ' none was set yet; for example, intClaimNo 0 with m_intClaimNo 0 gives 1.
            If intClaimNo > 0 Then
                m_intClaimNo = intClaimNo
            Else
                If m_intClaimNo < 1 Then
                    m_intClaimNo = 1
                End If
            End If

            m_lstRefName = m_rbn.GetlstName(m_oWin)


            If Not m_clm Is Nothing Then
                ' When no entry passes IsClaimItem, the Finally block shows the no-data text
                ' instead of revealing the words tab.
                If m_clm.ClaimList.Where(AddressOf IsClaimItem).Count = 0 Then
                    m_blnNoClaimData = True
                End If
            End If


            If m_clmCheck Is Nothing Then
                If Not m_clm Is Nothing Then

                    ' The checker captures the partial-match settings, the all-above-word checkbox
                    ' and the selected check-word form IDs at creation, so a change to any of them
                    ' only takes effect after m_clmCheck is cleared.
                    m_clmCheck = New clsPatStory2BL_CW.ClaimCheck(m_drg.SpecificationDocData, m_drg.ClaimDocData, True, _
                                                                  ctrPM.PartialMatchPara, chkAllAboveWord.Checked, _
                                                                  m_lstCheckWordFormID.ToArray, True, m_oWin, m_rbn)

                    blnTreeChange = True
                End If

            End If

            If Not m_clm Is Nothing Then
                lstDep = GetDependRoot(lst)
            Else
                lstDep = New List(Of Integer)
            End If

            'fix bug when press next do not jump to the next claim
            If intBeginingClaimNo = 0 Then
                intClaimNoFind = intClaimNo
                i = lstDep.FindIndex(Function(n) n = intClaimNoFind)
                If i > 0 Then
                    intBeginingClaimNo = lstDep(i - 1)
                End If
            End If
            'fix bug when press next do not jump to the next claim

            If Not m_clmCheck Is Nothing Then
                ' Stays False when no checker could be built because m_clm is Nothing.
                m_blnShowTree = m_clmCheck.AllowShowClaimTree
            End If

            ' The tree is rebuilt only when this call created a new checker.
            If blnTreeChange Then

                SettpgClaimTree()
            End If

            SettpgCheckSpecWords()
            SettpgBatchCheck()

            ' Pages with no case here, such as BatchCheck, leave the current tab selection as it
            ' is.
            Select Case m_spg
                Case dlgCheckClaim_CW.SHOW_PAGE.ClaimTree
                    tabCheckClaim.SelectedTab = tpgClaimTree
                Case dlgCheckClaim_CW.SHOW_PAGE.CheckClaimWords
                    tabCheckClaim.SelectedTab = tpgCheckClaimWordsEtc
                    tabCheckWordsEtc.SelectedTab = tpgWord
                Case dlgCheckClaim_CW.SHOW_PAGE.Repeat
                    tabCheckClaim.SelectedTab = tpgRepeat
                Case dlgCheckClaim_CW.SHOW_PAGE.Fluctuation
                    tabCheckClaim.SelectedTab = tpgFluctuation
            End Select

            SetFormSign(False)

            SettpgFluctuation()

            ' With no Word selection, or only a caret, the whole first CLAIM item range is
            ' selected and its start is scrolled into view. A non-empty selection is just
            ' reselected.
            Dim selRange As Word.Range = Nothing

            Dim sel As Word.Selection = m_oWin.Selection
            selRange = sel.Range
            If selRange Is Nothing OrElse sel.Start = sel.End Then
                If Not m_drg Is Nothing Then
                    Dim alldocrng As List(Of ItemRangeInfo) = m_drg.ALLDocRng
                    For Each itemrng As ItemRangeInfo In alldocrng
                        If itemrng.ID = "CLAIM" Then
                            If Not itemrng.TextRange Is Nothing Then
                                selRange = itemrng.TextRange.Duplicate
                            End If
                            ' The search stops at the first CLAIM item even when its TextRange is
                            ' Nothing. The caret range is then kept, reselected and scrolled to.
                            Exit For
                        End If
                    Next
                End If

                If Not selRange Is Nothing Then
                    selRange.Select()
                    Dim newRange As Word.Range = selRange.Duplicate
                    ' A collapsed copy is used so scrolling targets the start of the claim text
                    ' rather than the whole span.
                    newRange.SetRange(selRange.Start, selRange.Start)
                    m_oWin.ScrollIntoView(newRange)
                End If
            Else
                selRange.Select()
            End If

            ActiveWordWindow(m_oWin)

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace; the Load handler reports it through
            ' ShowErr.
            Throw ' 呼びもとに移譲
        Finally
            frm.Close()

            ' The handler is removed from the previous VSTO document object before being added to
            ' the current window's document, so repeated SetForm calls on the same document do not
            ' stack duplicate Shutdown handlers.
            If Not m_doc Is Nothing Then
                RemoveHandler m_doc.Shutdown, AddressOf doc_Shutdown
            End If
            Dim doc As Word.Document = m_oWin.Document
            m_doc = Globals.Factory.GetVstoObject(doc)
            AddHandler m_doc.Shutdown, AddressOf doc_Shutdown


            ' With no data, the words label stays visible with the no-data text and the words tab
            ' stays hidden. lblTreeMsg is left visible here because the Shown handler calls
            ' SetTreeMsg for it.
            If m_blnNoClaimData Then
                lblTreeMsg.Text = TEXT_LABEL_MSG_NO_DATA
                lblWordsMsg.Text = TEXT_LABEL_MSG_NO_DATA
            Else
                lblWordsMsg.Visible = False
                tabCheckWordsEtc.Visible = True
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Single-claim overload: the claim number alone becomes the dependency list, and a start claim
    ''' of 0 lets the main overload derive it.
    ''' </summary>
    Public Sub SetForm(ByVal spg As SHOW_PAGE, _
                           Optional ByVal intClaimNo As Integer = 0, _
                           Optional ByVal blnRefresh As Boolean = True)
        SetForm(spg, intClaimNo, New Integer() {intClaimNo}.ToList, 0, blnRefresh)
    End Sub


    ''' <summary>
    ''' Uses the node's claim number and DependRootList; the start claim is omitted, so it defaults
    ''' to 0 and is derived.
    ''' </summary>
    Private Sub SetForm(ByVal spg As SHOW_PAGE, _
                     ByVal nod As ClaimNode, Optional ByVal blnRefresh As Boolean = True)
        SetForm(spg, nod.ClaimNo, nod.DependRootList, , blnRefresh)
    End Sub

    ''' <summary>
    ''' Replaces m_lstCurrentDependRoot with the dependency roots of lst, or of the current list
    ''' when lst is Nothing. For each root claim it collects the distinct substrings of that claim's
    ''' text that match its own words or the search words of claims that depend on it.
    ''' m_blnRequireAutoScroll is False during the work and becomes True only on normal completion.
    ''' An empty root list exits early, leaving it False and the current list empty.
    ''' </summary>
    Public Sub SettpgCheckDepend(Optional ByVal lst As List(Of Integer) = Nothing, Optional ByVal intBeginingClaimNo As Integer = 0)

        Dim crmNo As Integer

        Dim dr() As DataRow
        Dim lstDep As List(Of Integer) = Nothing

        With Me

            Try

                If lst Is Nothing Then
                    ' A copy is taken because m_lstCurrentDependRoot is cleared below before it is
                    ' refilled.
                    lst = New List(Of Integer)
                    lst.AddRange(.m_lstCurrentDependRoot)
                End If

                lstDep = GetDependRoot(lst)

                .m_blnRequireAutoScroll = False
                .m_lstCurrentDependRoot.Clear()

                If lstDep.Count = 0 Then
                    Exit Sub
                Else
                    Me.Update()
                    ' At least one row with ID CLAIM and IS_TOKKYO true must exist, because dr(0)
                    ' is read without a check.
                    dr = m_dtFormName.Select("ID " & ConvSQLChar_WhereEqual("CLAIM") & _
                                            " AND IS_TOKKYO " & ConvSQLChar_WhereEqual(ConvBlnToStr(True)))

                    Me.m_strFormName = "" & dr(0)("NAME")

                    .m_lstCurrentDependRoot.AddRange(lstDep)

                End If

                Dim lst_selections = New List(Of String)
                Dim claimNumbers = New List(Of Integer)
                For sgn As Integer = 0 To .m_lstCurrentDependRoot.Count - 1

                    crmNo = .m_lstCurrentDependRoot(sgn)

                    claimNumbers.Add(crmNo)
                    Dim slugs = New List(Of Integer)
                    slugs.AddRange(claimNumbers)
                    ' Every root claim needs a ClaimWords entry, because cki is dereferenced
                    ' straight away.
                    Dim cki As clsPatStory_Common_CW_BL.ClaimWords = m_clmCheck.ClaimWordsList.Find(Function(cw) cw.ClaimNo = crmNo)

                    Dim words As List(Of String)
                    words = cki.WordsList.Select(Function(cwi) cwi.Word).ToList

                    '　依存請求項のファミリーのKeywords

                    words.AddRange(m_clmCheck.ClaimDependInfoList.Where(Function(cdi) cdi.DependClaimNo = crmNo).Select(Function(cdi) cdi.SearchWords))

                    ' Longest words come first because regex alternation takes the first
                    ' alternative that matches at a position. With "gear" and "gear box", the text
                    ' "gear box" then matches whole instead of only "gear".
                    words = words.OrderByDescending(Function(wds) wds.Count).ToList

                    Dim strPat As String = ""

                    Dim str As String
                    For j As Integer = 0 To words.Count - 1
                        str = words(j)
                        If Not strPat = "" Then
                            strPat = strPat & "|"
                        End If
                        ' Regex.Escape makes words that contain characters such as "(" or "."
                        ' match literally.
                        strPat = strPat & Regex.Escape(str)
                    Next

                    Dim matches As MatchCollection
                    Dim m As Match
                    Dim lst_matches = New List(Of String)
                    ' With no words there is no pattern to run, so no matches are collected for
                    ' that claim.
                    If Not strPat = "" Then
                        strPat = "(" & strPat & ")"
                        matches = Regex.Matches("" & cki.Text, strPat)
                        For Each m In matches
                            str = m.Value
                            ' Duplicate match texts are dropped, and first-appearance order is
                            ' kept.
                            If Not lst_matches.Contains(str) Then
                                lst_matches.Add(str)
                            End If
                        Next

                    End If
                    lst_selections = lst_matches
                Next


                .m_blnRequireAutoScroll = True

            Finally

            End Try

        End With

    End Sub

    ''' <summary>
    ''' Scans every tree node in m_lstClaimNode and collects, without duplicates, the claim number
    ''' of each node that has a direct child whose text parses to intClaimNo. For example, if claim
    ''' 4 sits under the nodes for claims 1 and 2, the result is {1, 2}. A claim that is no node's
    ''' child gives an empty array.
    ''' </summary>
    Public Function GetParentClaim(ByVal intClaimNo As Integer) As Integer()
        Dim intChildNo As Integer
        Dim lstParent As New List(Of Integer)
        Dim intParentNo As Integer
        Dim nodParent As TreeNode

        For Each cnd As ClaimNode In m_lstClaimNode
            nodParent = cnd.Node
            For Each nodChild As TreeNode In nodParent.Nodes
                intChildNo = clsPatStory2BL_CW.GetClaimNo(nodChild.Text)
                If intClaimNo = intChildNo Then
                    intParentNo = clsPatStory2BL_CW.GetClaimNo(nodParent.Text)
                    If Not lstParent.Exists(Function(n) n = intParentNo) Then
                        lstParent.Add(intParentNo)
                    End If
                End If
            Next
        Next

        Return lstParent.ToArray
    End Function

#End Region

    Private Sub App_Idle(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' The first build uses the page and claim already stored in the fields and always discards any
    ''' cached checker.
    ''' </summary>
    Private Sub dlgCheckClaim_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            SetForm(m_spg, m_intClaimNo, True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dlgCheckClaim_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' m_blnLoaded is set only here, after the first build, so handlers that test it ignore events
    ''' raised while the controls are being filled.
    ''' </summary>
    Private Sub dlgCheckClaim_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            m_blnShown = True
            SetTreeMsg()
            m_blnLoaded = True
            ' The message column takes the grid width less the claim column and a 20-pixel margin:
            ' a 500-pixel grid with an 80-pixel claim column gives 400.
            COL_MSG.Width = dgvErr.Width - COL_CLAIM.Width - 20
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dlgCheckClaim_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The first close attempt is cancelled and handed to CloseForm; the close goes through only
    ''' once m_blnClosing is True.
    ''' </summary>
    Private Sub dlgCheckClaim_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not m_blnClosing Then
                e.Cancel = True
                CloseForm()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dlgCheckClaim_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Consumes the flag set by a double-click in MouseDown and cancels one collapse, so
    ''' double-clicking an expanded node does not fold it. Expanding is not affected.
    ''' </summary>
    Private Sub tvwClaim_BeforeCollapse(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvwClaim.BeforeCollapse
        Try
            If m_blnDoubleClick Then
                e.Cancel = True
                m_blnDoubleClick = False
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.tvwClaim_BeforeCollapse", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The clicked node is stored as a ClaimNode and the visible selection is cleared, so clicking
    ''' the same node again raises AfterSelect again.
    ''' </summary>
    Private Sub tvwClaim_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwClaim.AfterSelect
        Try
            m_nodSelected = GetClaimNodeByTreeNode(tvwClaim.SelectedNode)
            tvwClaim.SelectedNode = Nothing
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.tvwClaim_AfterSelect", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only clicks on a node's label open the menu; clicks on the expand glyph, the indent or blank
    ''' space are ignored. Setting SelectedNode raises AfterSelect, which stores m_nodSelected
    ''' before the menu item can be clicked.
    ''' </summary>
    Private Sub tvwClaim_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tvwClaim.NodeMouseClick
        Dim hti As TreeViewHitTestInfo = tvwClaim.HitTest(e.Location)
        Try
            If hti Is Nothing OrElse hti.Location <> TreeViewHitTestLocations.Label Then
                Exit Sub
            End If
            tvwClaim.SelectedNode = e.Node
            cmiShowClaim.Text = clsUtil_CW.GetStringFormat(MENU_OPEN_CLAIM, New String() {e.Node.Text})
            tvwClaim.Cursor = Cursors.Default
            ' The menu opens at the screen cursor position, not at the click point inside the
            ' tree.
            cmnClaimMenu.Show(Cursor.Position)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.tvwClaim_NodeMouseClick", ex)
        End Try
    End Sub

    ''' <summary>
    ''' e.Clicks is 2 on the second press of a double-click; the flag stays set until the next
    ''' BeforeCollapse consumes it.
    ''' </summary>
    Private Sub tvwClaim_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tvwClaim.MouseDown
        Try
            If e.Button = MouseButtons.Left AndAlso e.Clicks = 2 Then
                m_blnDoubleClick = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.tvwClaim_MouseDown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is reset on every move and becomes a hand only over a label, matching the area
    ''' that opens the menu.
    ''' </summary>
    Private Sub tvwClaim_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tvwClaim.MouseMove
        Dim hti As TreeViewHitTestInfo = tvwClaim.HitTest(e.Location)
        Try
            tvwClaim.Cursor = Cursors.Default
            If hti Is Nothing Then
                Exit Sub
            End If
            If hti.Location = TreeViewHitTestLocations.Label Then
                tvwClaim.Cursor = Cursors.Hand
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.tvwClaim_MouseMove", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the claim-number range that matches the node chosen from the tree, then scrolls to
    ''' and selects its title in Word. Nothing happens when no node was chosen, the range list is
    ''' Nothing or no claim number matches.
    ''' </summary>
    Private Sub cmiShowClaim_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmiShowClaim.Click
        Dim fnt As Font
        Dim lstRange As List(Of clsPatStoryCW_BL.ClaimNoRange)
        Dim doc As Word.Document
        Dim rngDoc As Word.Range
        Dim rng As Word.Range

        Try
            fnt = sender.Font
            If Not m_nodSelected Is Nothing Then
                lstRange = m_drg.GetClaimNoRangeList()
                If lstRange Is Nothing Then
                    Exit Sub
                End If
                For Each cnr As clsPatStoryCW_BL.ClaimNoRange In lstRange
                    If cnr.ClaimNo = m_nodSelected.ClaimNo Then
                        doc = m_oWin.Document
                        rngDoc = doc.Range()
                        ' The title span is set on a copy of the whole document range, so
                        ' cnr.TitleRange itself is not moved by SetRange.
                        rng = rngDoc.Duplicate
                        rng.SetRange(cnr.TitleRange.Start, cnr.TitleRange.End)
                        m_oWin.ScrollIntoView(rng)
                        rng.Select()
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmiShowClaim_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the search-words settings on the text of all document items. On OK it rebuilds with
    ''' claim 0, which keeps the current claim, and clears the cache so the new settings apply.
    ''' </summary>
    Private Sub cmdSetUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSetUp.Click
        Dim lstRng As List(Of ItemRangeInfo)
        Dim strText As String

        Try
            If m_blnLoaded Then
                strText = ""
                lstRng = m_drg.ALLDocRng
                ' Item texts are joined with CRLF and passed to the settings dialog as one block.
                For Each iri As ItemRangeInfo In lstRng
                    ' Item texts are joined with CRLF and passed to the settings dialog as one
                    ' block.
                    If Not iri.TextRange Is Nothing Then
                        strText = strText & iri.TextRange.Text & vbCrLf
                    End If
                Next
                strText = clsUtil_CW.TrimMultiLine(strText)
                Using dlg As New dlgSearchWordsInfoCW(strText)
                    If dlg.ShowDialog(Me) = DialogResult.OK Then
                        SetForm(m_spg, 0, True)
                    End If
                End Using
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmdSetUp_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' m_blnLoaded is cleared while RefreshForm runs so that handlers raised by the rebuild do
    ''' nothing. Finally sets it back even if RefreshForm throws.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefresh.Click
        Try
            If m_blnLoaded Then
                m_blnLoaded = False
                m_blnWordChange = False
                RefreshForm()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmdRefresh_Click", ex)
        Finally
            m_blnLoaded = True
        End Try
    End Sub

    Private Sub chkGroupCategory_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkGroupCategory.CheckedChanged
        Try
            If m_blnLoaded Then
                ' BeginInvoke defers the tree rebuild until this event has finished. The setting
                ' is saved in m_htParaUser as a string.
                Me.BeginInvoke(New Action(AddressOf SettpgClaimTree))
                m_htParaUser("GROUP_CLAIM_TREE_CATEGORY") = ConvBlnToStr(chkGroupCategory.Checked)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.chkGroupCategory_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The checkbox is an input to the checker, so a full refresh runs. Clearing m_blnWordChange
    ''' stops the next tab change from refreshing again.
    ''' </summary>
    Private Sub chkAllAboveWord_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllAboveWord.CheckedChanged
        Try
            If m_blnLoaded Then
                m_blnWordChange = False
                RefreshForm()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.chkAllAboveWord_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmdClose_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The all-above-word option is disabled on the Repeat, BatchCheck and Fluctuation tabs. m_spg
    ''' follows the tab so later SetForm calls reopen it, and a pending word change triggers one
    ''' refresh when the tab changes.
    ''' </summary>
    Private Sub tabCheckClaim_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabCheckClaim.SelectedIndexChanged
        Dim spg As SHOW_PAGE
        Dim strName As String

        Try
            If tabCheckClaim.SelectedTab.Equals(tpgRepeat) OrElse tabCheckClaim.SelectedTab.Equals(tpgBatchCheck) _
                OrElse tabCheckClaim.SelectedTab.Equals(tpgFluctuation) Then
                chkAllAboveWord.Enabled = False
            Else
                chkAllAboveWord.Enabled = True
            End If

            strName = tabCheckClaim.SelectedTab.Name
            spg = SHOW_PAGE.ClaimTree
            Select Case strName
                Case "tpgClaimTree"
                    m_spg = SHOW_PAGE.ClaimTree
                Case "tpgCheckClaimWordsEtc"
                    m_spg = SHOW_PAGE.CheckClaimWords
                Case "tpgBatchCheck"
                    m_spg = SHOW_PAGE.BatchCheck
                Case "tpgRepeat"
                    m_spg = SHOW_PAGE.Repeat
                Case "tpgFluctuation"
                    m_spg = SHOW_PAGE.Fluctuation
            End Select

            If m_blnWordChange AndAlso m_blnLoaded Then
                m_blnWordChange = False
                RefreshForm()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.tabCheckClaim_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub cmdPrintTree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrintTree.Click
        Try
            Using dlg As New PrintDialog
                dlg.Document = pdcTree
                ' Printing runs only when the user confirms the dialog; pdcTree supplies the
                ' pages.
                If dlg.ShowDialog(Me) = DialogResult.OK Then pdcTree.Print()
            End Using
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmdPrintTree_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the indexes of all selected rows, or the clicked row when no cells are selected. If
    ''' cells are selected but no whole rows are, the list passed on stays empty. A header
    ''' double-click with no selection also passes an empty list.
    ''' </summary>
    Private Sub dgvErr_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvErr.CellMouseDoubleClick
        Dim lstRow As List(Of Integer)
        Dim i As Integer

        Try
            If m_blnLoaded Then
                lstRow = New List(Of Integer)
                If dgvErr.SelectedCells.Count > 0 Then
                    For i = 0 To dgvErr.SelectedRows.Count - 1
                        lstRow.Add(dgvErr.SelectedRows(i).Cells(0).RowIndex)
                    Next
                ElseIf e.RowIndex >= 0 Then
                    lstRow.Add(e.RowIndex)
                End If
                ShowWarnClaimForm(lstRow)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvErr_CellMouseDoubleClick", ex)
        End Try
    End Sub

    ''' <summary>
    ''' A right-click on an unselected row makes it the only selection, so a following action
    ''' targets it. A right-click on a row that is already selected keeps a multi-row selection.
    ''' </summary>
    Private Sub dgvErr_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvErr.CellMouseDown
        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            If m_blnLoaded AndAlso e.Button = MouseButtons.Right AndAlso Not dgvErr.Rows(e.RowIndex).Selected Then
                dgvErr.ClearSelection()
                dgvErr.Rows(e.RowIndex).Selected = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.dgvErr_CellMouseDown", ex)
        End Try
    End Sub

    Private Sub cmdShowClaimWordsOnDoc_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cmdShowWordOnDoc.MouseClick
        Try
            If m_blnLoaded Then
                ' The words menu opens at the cursor only after the first build has finished.
                cmnClaimWords.Show(Cursor.Position)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cmdShowClaimWordsOnDoc_MouseClick", ex)
        End Try
    End Sub

    Private Sub cboForm_CheckClaimWordsEtc_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboForm_CheckClaimWordsEtc.SelectedValueChanged
        Try
            If m_blnLoaded Then
                ' The spec words tab is rebuilt for the newly chosen form, but only after the
                ' first build.
                SettpgCheckSpecWords()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cboForm_CheckClaimWordsEtc_SelectedValueChanged", ex)
        End Try
    End Sub

    Private Sub cboSort_Words_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSort_Words.SelectedIndexChanged
        Try
            If m_blnLoaded Then
                ' Re-sorts the words grid without rebuilding the checker.
                SortWordsGrid()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgCheckClaim.cboSort_Words_SelectedIndexChanged", ex)
        End Try
    End Sub

End Class

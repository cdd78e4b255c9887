' A dialog where the user assigns keyboard shortcuts to functions. SetInit clears the key hooks
' and fills a two-column list view from ShortCutKeyInfo. Group header rows, blank separator rows
' and disabled function rows have Nothing as Tag, and enabled function rows carry their function
' ID. The key column keeps its Keys value in its own Tag. A key pressed on a selected row rewrites
' that column. OK runs Check_Exec, which rejects duplicate keys and otherwise rebuilds m_sk's user
' key list and saves it.
Imports System.Windows.Forms
Public Class dlgSetShortCutKeyCW
    Private m_sk As ShortCutKeyInfo
    ''' <summary>
    ''' Function ID and key pairs for disabled functions whose stored key is still recognized,
    ''' collected in SetInit and appended again in Check_Exec so saving keeps them.
    ''' </summary>
    Private m_lstKeepUserKeyPair As New List(Of KeyValuePair(Of String, Keys))


#Region "諸設定値"
    ''' <summary>
    ''' SetInit has to run after InitializeComponent because it uses lvwSK and the note labels.
    ''' </summary>
    Public Sub New(ByVal sk As ShortCutKeyInfo)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        SetInit(sk)

    End Sub
#End Region

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            ' On a duplicate, Check_Exec shows a message and returns False, so the dialog stays
            ' open; only a successful check sets OK and closes it.
            If Check_Exec() Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSetShortCutKeyW.cmdOK_Click", ex)
        End Try
    End Sub


    Private Sub lvwSK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSK.SelectedIndexChanged
        Try
            Dim lvSelItems As ListView.SelectedListViewItemCollection = lvwSK.SelectedItems

            If lvSelItems.Count = 0 Then
                Exit Sub
            End If

            'ポインタを合わせただけでは、選択されないようにする
            Dim lvItemInfo As ListViewItem = lvSelItems(0)
            ' Rows with no Tag (headers, separators and disabled functions) are deselected at
            ' once, so only enabled function rows can stay selected.
            If lvItemInfo.Tag Is Nothing Then
                lvItemInfo.Selected = False
                Exit Sub
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSetShortCutKeyW.lvwSK_SelectedIndexChanged", ex)
        End Try
    End Sub


    Private Sub lvwSK_PreviewKeyDown(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) _
                                     Handles lvwSK.PreviewKeyDown
        Try
            Dim intKey As Keys
            Dim lvSelItems As ListView.SelectedListViewItemCollection = lvwSK.SelectedItems

            If lvSelItems.Count = 0 Then
                Exit Sub
            End If

            'ポインタを合わせただけでは、選択されないようにする
            Dim lvItemInfo As ListViewItem = lvSelItems(0)
            If lvItemInfo.Tag Is Nothing Then
                Exit Sub
            End If

            ' Combines the pressed key with the modifiers held right now; pressing S with Ctrl
            ' held gives Keys.S Or Keys.Control.
            intKey = (e.KeyCode And Keys.KeyCode) Or (Control.ModifierKeys)
            Dim sKeyName As String = ""

            Dim oKey As Boolean = False
            ' Only Delete with no modifier matches here; it clears the assignment, leaving an
            ' empty name and Keys.None in the Tag.
            If intKey = Keys.Delete Then
                intKey = Keys.None
                oKey = True
            Else
                'キーの名前
                sKeyName = GetKeyName(intKey)
                ' GetKeyName returns "" for combinations it does not accept as shortcuts, so such
                ' presses leave the row unchanged.
                If sKeyName <> "" Then
                    oKey = True 'キーの名前認識
                End If
            End If

            If oKey Then
                Dim lvItem As ListViewItem.ListViewSubItem = lvItemInfo.SubItems(1)
                lvItem.Text = sKeyName
                lvItem.Tag = intKey
                ' Marks the handled key as an input key for the list view, so the form does not
                ' process it as a dialog key.
                e.IsInputKey = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSetShortCutKeyW.lvwSK_PreviewKeyDown", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills lvwSK once per dialog; the rows and the key column Tags it sets are what
    ''' lvwSK_PreviewKeyDown edits and Check_Exec reads.
    ''' </summary>
    Private Sub SetInit(ByVal sk As ShortCutKeyInfo)
        'すべてのキーフックを解除
        InterceptKeys.SetTargetKeys(New Keys() {})

        m_sk = sk
        ' Places lblNote2 directly after lblNote1 on the same line.
        lblNote2.Left = lblNote1.Right

        Dim oApp, oApp_N As Boolean

        With Globals.ThisAddIn_CW
            oApp = .AllowUse_App
            oApp_N = .AllowUse_App_N
        End With

        ' Starts from TARGET_USER.Any and ORs in ALL and/or NEX according to the add-in's
        ' permissions; GetFuncInfoList receives the result.
        Dim eUser As ShortCutKeyInfo.TARGET_USER = ShortCutKeyInfo.TARGET_USER.Any
        If oApp Then
            eUser = eUser Or ShortCutKeyInfo.TARGET_USER.ALL
        End If
        If oApp_N Then
            eUser = eUser Or ShortCutKeyInfo.TARGET_USER.NEX
        End If
        
        With lvwSK
            .View = View.Details

            'メニュー条目
            .Columns.Add("菜单条目", 300)
            'ショートカット
            .Columns.Add("快捷键", 150)

            Dim lstUserKeys As List(Of KeyValuePair(Of String, Keys)) = m_sk.UserKeyList

            '最初のグループの前には区切り行を入れない
            Dim foundUserKey As Boolean = False

            ' foundUserKey only marks that a group has been written, so a blank separator row goes
            ' before every group except the first.
            For Each kvpGroupNames As KeyValuePair(Of String, String) In m_sk.GroupList
                '区切り行
                If foundUserKey Then
                    Dim lvSpace As New ListViewItem("")
                    lvSpace.Tag = Nothing
                    .Items.Add(lvSpace)
                Else
                    foundUserKey = True
                End If

                Dim strGroupId As String = kvpGroupNames.Key
                Dim strGroupName As String = kvpGroupNames.Value

                'グループ行
                Dim lvItemGroup As New ListViewItem(strGroupName)
                lvItemGroup.Tag = Nothing
                lvItemGroup.Font = New Font(lvwSK.Font.FontFamily, 12, FontStyle.Bold)
                .Items.Add(lvItemGroup)


                For Each fi As ShortCutKeyInfo.FuncInfo In m_sk.GetFuncInfoList(strGroupId, eUser)
                    Dim key As Keys = Keys.None
                    Dim pos As Integer
                    Dim char_Key As String = ""

                    Dim strFuncId As String = fi.FuncID
                    Dim strFuncName As String = "　" & fi.FuncName
                    Dim isEnabled As Boolean = fi.Enabled
                    Dim lvItems As New ListViewItem(strFuncName)
                    ' Turning off item style lets the key column of an enabled row take its own
                    ' bold font; disabled rows keep one style, so the whole row is gray.
                    If isEnabled Then
                        lvItems.UseItemStyleForSubItems = False
                    End If

                    'ショートカットキーを探す
                    pos = lstUserKeys.FindIndex(Function(x) x.Key = strFuncId)

                    If pos >= 0 Then
                        Dim kvp As KeyValuePair(Of String, Keys) = lstUserKeys(pos)

                        'キーの値を退避
                        key = kvp.Value

                        'キーの名前
                        char_Key = GetKeyName(key)
                        ' A stored key that GetKeyName rejects, such as a plain letter, counts as
                        ' unassigned.
                        If char_Key = "" Then
                            key = Keys.None
                        End If
                    End If

                    ' Only enabled rows get the function ID, so disabled rows cannot be selected
                    ' and Check_Exec skips them.
                    If isEnabled Then
                        lvItems.Tag = strFuncId
                    Else
                        '使えないのは色を変える。
                        lvItems.ForeColor = SystemColors.GrayText

                        '使えないキーでも入力された場合は保持しておく
                        If key <> Keys.None Then
                            m_lstKeepUserKeyPair.Add(New KeyValuePair(Of String, Keys)(strFuncId, key))
                        End If
                    End If

                    Dim col As ListViewItem.ListViewSubItem
                    col = lvItems.SubItems.Add(char_Key)
                    If isEnabled Then
                        col.Font = New Font(lvItems.Font, FontStyle.Bold)
                    End If
                    ' Check_Exec reads this Tag back as the row's key, and the key handler
                    ' overwrites it.
                    col.Tag = key

                    .Items.Add(lvItems)
                Next
            Next

        End With
    End Sub

    'キーの名前
    Private Function GetKeyName(ByVal Key As Keys) As String
        ' Builds the name with modifiers in the order Ctrl, Alt, Shift, then adds the base key
        ' name from m_sk.KeyNameDic. It returns that name only if the base key is in the
        ' dictionary and Ctrl or Alt is held, or the base key is F1 to F24. Ctrl+Shift+F5 gives
        ' "Ctrl+Shift+" plus the F5 name. Shift+A returns "", because Shift alone does not
        ' qualify.
        Dim oShortKey As Boolean = False
        Dim oOtherKey As Boolean = False
        Dim sRet As String = ""
        Dim strKeyName As String
        If (Key And Keys.Control) = Keys.Control Then
            sRet = sRet & "Ctrl"
            oOtherKey = True
        End If

        If (Key And Keys.Alt) = Keys.Alt Then
            If sRet <> "" Then
                sRet = sRet & "+"
            End If
            sRet = sRet & "Alt"
            oOtherKey = True
        End If

        If (Key And Keys.Shift) = Keys.Shift Then
            If sRet <> "" Then
                sRet = sRet & "+"
            End If
            sRet = sRet & "Shift"
        End If

        ' Clears the three modifier bits to leave the base key for the dictionary lookup.
        Dim intKey As Keys = Key And (Not Keys.Control) And (Not Keys.Alt) And (Not Keys.Shift)

        Dim dicKeyNames As Dictionary(Of Keys, String) = m_sk.KeyNameDic

        If dicKeyNames.ContainsKey(intKey) Then
            If sRet <> "" Then
                sRet = sRet & "+"
            End If
            strKeyName = dicKeyNames(intKey)
            sRet = sRet & strKeyName

            If oOtherKey Then
                oShortKey = True    'Ctrl,Altと組み合わさっていればOK
            Else
                'F1～F24なら単独でも動作可能
                If intKey >= Keys.F1 AndAlso intKey <= Keys.F24 Then
                    oShortKey = True
                End If
            End If
        End If

        If oShortKey Then
            Return sRet
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' キーが重複していないかチェックし、OKなら設定を保存する
    ''' </summary>
    ''' <returns>Boolean：重複がなければTrue</returns>
    ''' <remarks></remarks>
    Private Function Check_Exec() As Boolean
        ' Maps each assigned key to the function ID of the first row that used it. A later row
        ' with the same key stops the check: that row is selected and False is returned with
        ' nothing saved.
        Dim dicUserKeys As New Dictionary(Of Keys, String)

        Dim lstUserNew As List(Of KeyValuePair(Of String, Keys))

        Dim strMsg As String = ""

        'キーの重複チェック
        For Each lvItem As ListViewItem In lvwSK.Items
            If (lvItem.Tag IsNot Nothing) AndAlso (lvItem.SubItems.Count > 1) Then
                ' Reads the boxed Keys from the key column Tag through Integer.
                Dim kCheck As Keys = CType(lvItem.SubItems(1).Tag, Integer)
                If kCheck <> Keys.None Then
                    If dicUserKeys.ContainsKey(kCheck) Then
                        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.check, "确认", "{0}重复。" & vbCrLf & "（{1}）", New String() {"Key", GetKeyName(kCheck)})
                        lvwSK.Select()
                        lvItem.Selected = True
                        Return False
                    Else
                        Dim strTag As String = CStr(lvItem.Tag)

                        dicUserKeys.Add(kCheck, strTag)
                    End If
                End If
            End If
        Next

        '重複はなし
        'ユーザー設定を削除して最新版を追加
        lstUserNew = m_sk.UserKeyList  'さらにメモリ上の更新
        '今回の設定を追加
        lstUserNew.Clear()
        ' The list is cleared and refilled from the dictionary with each pair turned around into
        ' (function ID, key); rows whose key is None add nothing.
        lstUserNew.AddRange(dicUserKeys.Select(Function(kvp As KeyValuePair(Of Keys, String)) As KeyValuePair(Of String, Keys)
                                                   Return New KeyValuePair(Of String, Keys)(kvp.Value, kvp.Key)
                                               End Function))

        '使えないキーの項目も追加
        lstUserNew.AddRange(m_lstKeepUserKeyPair)

        ' Saves only after the list holds both the new pairs and the kept pairs of disabled
        ' functions.
        m_sk.SaveUserKeyXML()

        Return True
    End Function
End Class

Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

''' <summary>
''' 選択範囲の名称の後ろに附图标记（符号）を挿入・修正する（dlgSelectInsNameBySign_CW の逆）
''' 関键词管理表の名称を選択範囲から探し、符号がない・違う箇所を一覧にする
''' </summary>
Public Class dlgSelectInsSignByName_CW
    Inherits System.Windows.Forms.Form

    Private m_oWin As Word.Window
    Private m_rngTarget As Word.Range
    ''' <summary>
    ''' Snapshot of the target range's text, taken when the dialog is built. Check_Exec compares
    ''' against it and refuses to edit if the text changed while the dialog was open.
    ''' </summary>
    Private m_strRngText As String
    ''' <summary>
    ''' True only when SetForm listed at least one place to fix. Callers read it through Ready.
    ''' </summary>
    Private m_blnReady As Boolean = False
    Private m_rbn As rbnCW
    '選択範囲で見つかった「名称＋符号」（正しいものも含む。置換対象外の判定用）
    Private m_lstOrgText As New List(Of String)

    ''' <summary>
    ''' The grid is filled inside the constructor, so Ready already holds its final value before the
    ''' dialog is shown.
    ''' </summary>
    Public Sub New(rbn As rbnCW, ByVal oWin As Word.Window, ByVal rngTarget As Word.Range)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        m_oWin = oWin
        m_rbn = rbn
        m_rngTarget = rngTarget
        m_strRngText = m_rngTarget.Text
        SetForm()
    End Sub

    Public ReadOnly Property Ready() As Boolean
        Get
            Return m_blnReady
        End Get
    End Property

    Private Sub SetForm()
        Dim strRngText As String = "" & m_rngTarget.Text
        ' Entries with an empty sign (key) or an empty name (value) are dropped, so each remaining
        ' name has at least one sign to insert.
        Dim lstPair As List(Of KeyValuePair(Of String, String)) =
            (From c As KeyValuePair(Of String, String) In m_rbn.GetlstSignNameInfo(m_oWin)
             Where c.Key <> "" AndAlso c.Value <> "").ToList
        ' Names run longest first. A longer name that contains a shorter one is matched and
        ' blanked out before the shorter one is searched.
        Dim lstName As List(Of String) = (From c In lstPair Order By c.Value.Length Descending Select c.Value Distinct).ToList

        Dim strDocText As String = "" & m_oWin.Document.Content.Text
        ' The optional SIGN group is an optional opening bracket (half or full width), letters or
        ' digits, an optional prime mark and an optional closing bracket. For example, "弹簧（12）"
        ' gives SIGN "（12）", and a bare "弹簧" gives an empty SIGN.
        Const SIGN_PTN As String = "(?<SIGN>[\(（]?[\dA-Za-z]+['’]?[\)）]?)?"
        dgvWords.Rows.Clear()
        m_lstOrgText.Clear()
        For Each strName As String In lstName
            Dim strNameTmp As String = strName
            '同じ名称に複数の符号がある場合は最小の符号
            Dim strSign As String = (From c In lstPair Where c.Value = strNameTmp
                                     Order By New clsPatStory_Common_CW_BL.SignNumSortKey(c.Key) Select c.Key).First
            Dim strBareSign As String = strSign
            '本文で括弧付きで書かれている符号は括弧付きで挿入する
            If strDocText.Contains(strName & "（" & strSign & "）") Then strSign = "（" & strSign & "）"
            For Each m As Match In Regex.Matches(strRngText, Regex.Escape(strName) & SIGN_PTN)
                Dim strOrg As String = m.Value
                ' Each distinct match is recorded, correct or not, and later passed to GetRngBatch
                ' in Check_Exec together with the texts to replace.
                If Not m_lstOrgText.Contains(strOrg) Then m_lstOrgText.Add(strOrg)
                ' Brackets are stripped before the comparison, so "（12）" and "12" both count as
                ' the correct sign 12 and get no row.
                If Regex.Replace(m.Groups("SIGN").Value, "[\(（\)）]", "") = strBareSign Then Continue For
                ' An original text gets only one row even if it occurs several times. Check_Exec
                ' later processes every range found for it.
                If (From r As DataGridViewRow In dgvWords.Rows Where "" & r.Cells(COL_ORIGINAL_TEXT.Index).Value = strOrg).Any Then Continue For
                ' Columns are selected flag, name, sign to insert and original text. New rows
                ' start checked.
                Dim intRow As Integer = dgvWords.Rows.Add(True, strName, strSign, strOrg)
                ' An empty SIGN means the name had no sign. Only a different existing sign is
                ' shown in red.
                If m.Groups("SIGN").Value <> "" Then
                    '違う符号が付いている
                    dgvWords(COL_SIGN.Index, intRow).Style.ForeColor = Color.Red
                End If
            Next
            '見つかった箇所を空白にして、短い名称が長い名称の中で見つからないようにする
            strRngText = Regex.Replace(strRngText, Regex.Escape(strName) & SIGN_PTN, Function(m) clsUtil_CW.RepeatString("　", m.Length))
        Next

        ' With no rows, OK stays disabled and Ready reports False to the caller.
        m_blnReady = dgvWords.Rows.Count > 0
        cmdOK.Enabled = m_blnReady
    End Sub

    Private Sub dlgSelectInsSignByName_CW_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        m_rngTarget.Select()
    End Sub

    Private Sub cmdAllCheck_Click(sender As Object, e As EventArgs) Handles cmdAllCheck.Click
        SetAllCheck(True)
    End Sub

    Private Sub cmdAllUnCheck_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck.Click
        SetAllCheck(False)
    End Sub

    Private Sub SetAllCheck(blnVal As Boolean)
        For intRow As Integer = 0 To dgvWords.Rows.Count - 1
            dgvWords(COL_SEL.Index, intRow).Value = blnVal
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' Commits a cell that is still being edited, so the last checkbox or sign typed is
            ' what Check_Exec reads.
            dgvWords.EndEdit()
            ' The form closes only when the replacement succeeded. Validation failures keep it
            ' open for correction.
            If Check_Exec() Then CloseForm()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectInsSignByName.cmdOK_Click", ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        CloseForm()
    End Sub

    ''' <summary>
    ''' チェックした行の箇所を「名称＋符号」に置き換える
    ''' </summary>
    Private Function Check_Exec() As Boolean
        ' The grid's original texts only match the document while the range text equals the
        ' snapshot, so any change aborts the operation.
        If m_rngTarget Is Nothing OrElse m_rngTarget.Text <> m_strRngText Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.WAR, "中断", "所选内容已更改。" & vbCrLf & "中止处理。")
            Return False
        End If

        Dim lstName As New List(Of KeyValuePair(Of String, String))
        For intRow As Integer = 0 To dgvWords.Rows.Count - 1
            If Not CBool(dgvWords(COL_SEL.Index, intRow).Value) Then Continue For
            Dim strName As String = Trim("" & dgvWords(COL_WORD.Index, intRow).Value)
            Dim strSign As String = Trim("" & dgvWords(COL_SIGN.Index, intRow).Value)
            Dim strOrg As String = "" & dgvWords(COL_ORIGINAL_TEXT.Index, intRow).Value
            ' A checked row with an empty sign stops the whole run and moves the current cell to
            ' it.
            If strSign = "" Then
                clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", "必需输入""{0}""。", COL_SIGN.HeaderText)
                dgvWords.CurrentCell = dgvWords(COL_SIGN.Index, intRow)
                Return False
            End If
            ' The key is the original text and the value is the replacement. For example, name
            ' "弹簧", sign "12" and original "弹簧" give the pair ("弹簧", "弹簧12"). A row whose name and
            ' sign already equal the original adds nothing.
            If strName & strSign <> strOrg Then lstName.Add(New KeyValuePair(Of String, String)(strOrg, strName & strSign))
        Next
        ' This error also appears when every checked row was left unchanged.
        If lstName.Count = 0 Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.ERR, "输入错误", "请选择""{0}""。", COL_SEL.HeaderText)
            Return False
        End If

        ' All replacements form one undo step. Finally closes the record even if an exception
        ' escapes.
        Dim Recs As Word.UndoRecord = Globals.ThisAddIn_CW.Application.UndoRecord
        Recs.StartCustomRecord("dlgSelectInsSignByName.Check_Exec")
        Try
            Dim dicRng As New Dictionary(Of String, List(Of Word.Range))
            Dim lstInsName As List(Of String) = (From c In lstName Order By c.Key.Length Descending Select c.Key).ToList
            Dim lstEtc As List(Of String) = (From c In m_lstOrgText Order By c.Length Descending).ToList
            clsPatStory2BL_CW.GetRngBatch(m_oWin, m_rngTarget.Duplicate, lstInsName, lstEtc, dicRng)
            '長い原文から置き換え、置き換えた箇所の中の短い原文（「名称」の中の「名称（符号）」等）は置き換えない
            Dim lstDone As New List(Of Word.Range)
            For Each strKey As String In dicRng.Keys
                ' Find returns a default pair whose Value is Nothing when the key is not a checked
                ' original, and the next line skips that case.
                Dim strValue As String = lstName.Find(Function(x) x.Key = strKey).Value
                If strValue Is Nothing Then Continue For
                For Each rng As Word.Range In dicRng(strKey)
                    If rng Is Nothing OrElse "" & rng.Text = "" Then Continue For
                    ' A range overlapping one already replaced is left alone. This is how a short
                    ' original inside a replaced longer one is kept unchanged.
                    If lstDone.Exists(Function(c) clsPatStoryCW_BL.IntersectRange(c, rng)) Then Continue For
                    Dim rng2 As Word.Range = rng.Duplicate
                    rng2.Text = strValue
                    ' A copy taken after the text is set is kept as the replaced span for later
                    ' overlap checks.
                    lstDone.Add(rng2.Duplicate)
                    clsPatStoryCW_BL.SetPasteRangeCond(rng2, Word.WdColorIndex.wdBlue)
                Next
            Next
            m_rngTarget.Select()
            Return True
        Finally
            Recs.EndCustomRecord()
        End Try
    End Function

    Private Sub CloseForm()
        Try
            ' A failure to reactivate the Word window is ignored so the form still closes.
            WordHanleUtility.ActiveWordWindow(m_oWin)
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

End Class

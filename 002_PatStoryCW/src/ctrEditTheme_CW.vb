' A grid control for editing an ordered list of sentence parts, where each row holds a display
' text and a part type. SetControl takes the caller's list, seeds it with defaults if it is empty,
' and fills the grid from it. The user then reorders, adds and deletes rows through the up/down
' buttons and the context menu. Restore writes the grid back into that same list object, so
' SetControl must run before Restore.
Imports PatStoryCW.PatStoryCommon

Public Class ctrEditTheme_CW
    ''' <summary>
    ''' These captions label the context-menu items, and GetDispTypeName also wraps them as the
    ''' fixed text of non-editable rows.
    ''' </summary>
    Private Const DISP_COMPONENT As String = "插入权利要求的构成文字"
    Private Const DISP_NAME As String = "插入发明名称"
    Private Const DISP_REF_NO_DESC As String = "插入引用的权利要求"
    Private Const DISP_FIXED_PHRASE As String = "插入固定文字"

    Private Const GRID_DISP_FMT As String = "（{0}）"

    ''' <summary>
    ''' Holds the caller's own list, not a copy. SetControl may append defaults to it, and Restore
    ''' clears and refills it, so the caller sees the edited result in this object.
    ''' </summary>
    Private m_lstPart As List(Of EditThemeSetting.SentencePart)

    Public Sub SetControl(lstPart As List(Of EditThemeSetting.SentencePart), Optional blnNeedRefNoInfo As Boolean = False)
        m_lstPart = lstPart
        cmiAddComponent.Text = DISP_COMPONENT
        cmiAddName.Text = DISP_NAME
        cmiAddRefNoDesc.Text = DISP_REF_NO_DESC
        cmiAddFixedPhrase.Text = DISP_FIXED_PHRASE

        ' When the menu item is removed, the user has no way to add a RefNoDesc part.
        If Not blnNeedRefNoInfo Then
            cmn.Items.Remove(cmiAddRefNoDesc)
        End If

        With m_lstPart
            ' Defaults are added only to an empty list. With blnNeedRefNoInfo True this gives
            ' three rows: Component, RefNoDesc, Name; otherwise it gives Component and Name.
            If .Count = 0 Then
                .Add(New EditThemeSetting.SentencePart(EditThemeSetting.SentencePart.PART_TYPE.Component, ""))
                If blnNeedRefNoInfo Then
                    .Add(New EditThemeSetting.SentencePart(EditThemeSetting.SentencePart.PART_TYPE.RefNoDesc, ""))
                End If
                .Add(New EditThemeSetting.SentencePart(EditThemeSetting.SentencePart.PART_TYPE.Name, ""))

            End If
        End With

        dgvParts.Rows.Clear()
        For Each part In m_lstPart
            Dim typ As EditThemeSetting.SentencePart.PART_TYPE = part.PartType
            Dim strPart As String

            ' Only fixed-phrase rows show their stored text. Every other type shows its bracketed
            ' caption, which CellBeginEdit keeps read-only.
            If typ = EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase Then
                strPart = part.FixedPhrase
            Else
                strPart = GetDispTypeName(typ)
            End If

            ' Rows.Add returns the index of the new row, which SetBackColor needs to find the
            ' cell.
            SetBackColor(dgvParts.Rows.Add(strPart, typ))
        Next
        COL_PART.Width = dgvParts.Width - 23
    End Sub

    ''' <summary>
    ''' Grid order becomes list order. Non-fixed rows are saved with empty text because their shown
    ''' caption is derived from the type, not stored.
    ''' </summary>
    Public Sub Restore()
        m_lstPart.Clear()
        For intRow As Integer = 0 To dgvParts.Rows.Count - 1
            Dim strPart As String = ""
            ' The type column holds the enum value, and CInt converts the cell's object back to
            ' the enum.
            Dim typ As EditThemeSetting.SentencePart.PART_TYPE = CInt(dgvParts(COL_TYPE.Index, intRow).Value)
            If typ = EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase Then
                strPart = CStr(dgvParts(COL_PART.Index, intRow).Value)
            End If

            m_lstPart.Add(New EditThemeSetting.SentencePart(typ, strPart))
        Next
    End Sub

    ''' <summary>
    ''' The Component item is enabled only while no row has the Component type, so the menu cannot
    ''' add a second one.
    ''' </summary>
    Private Sub cmn_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles cmn.Opening

        Dim bln As Boolean = _
            (From r As DataGridViewRow In dgvParts.Rows Where r.Cells(COL_TYPE.Name).Value = _
             EditThemeSetting.SentencePart.PART_TYPE.Component).Count() = 0
        cmiAddComponent.Enabled = bln


        ' Deleting needs a current row, since DeletePart removes dgvParts.CurrentRow.
        cmiDeletePart.Enabled = dgvParts.CurrentCell IsNot Nothing

    End Sub


    ''' <summary>
    ''' Grays the part cell of every non-fixed row so it looks different from the editable
    ''' fixed-phrase rows.
    ''' </summary>
    Private Sub SetBackColor(intRow As Integer)
        Dim typ As EditThemeSetting.SentencePart.PART_TYPE = CInt(dgvParts(COL_TYPE.Index, intRow).Value)

        If typ <> EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase Then
            Dim cel As DataGridViewCell = dgvParts(COL_PART.Index, intRow)
            With cel.Style
                .BackColor = Color.LightGray
                .SelectionForeColor = Color.LightGray
            End With
        End If
    End Sub

    ''' <summary>
    ''' Inserts at the current row's index, which pushes that row down. For example, with row 2
    ''' current, the new part becomes row 2 and the old one moves to row 3. With no current row, the
    ''' part is appended. A FixedPhrase gets empty text, ready for typing.
    ''' </summary>
    Private Sub AddPart(typ As EditThemeSetting.SentencePart.PART_TYPE)
        Dim strWord As String = GetDispTypeName(typ)
        Dim rowCur As DataGridViewRow = dgvParts.CurrentRow
        Dim intRow As Integer = 0

        If dgvParts.CurrentRow IsNot Nothing Then
            intRow = rowCur.Index
            dgvParts.Rows.Insert(intRow, strWord, typ)
        Else
            intRow = dgvParts.Rows.Add(strWord, typ)
        End If

        SetBackColor(intRow)
        dgvParts.CurrentCell = dgvParts(COL_PART.Index, intRow)

    End Sub

    ''' <summary>
    ''' FixedPhrase and any other type not listed return an empty string without formatting.
    ''' </summary>
    Private Function GetDispTypeName(typ As EditThemeSetting.SentencePart.PART_TYPE) As String
        Dim strName As String = ""

        Select Case typ
            Case EditThemeSetting.SentencePart.PART_TYPE.Component
                strName = DISP_COMPONENT


            Case EditThemeSetting.SentencePart.PART_TYPE.Name
                strName = DISP_NAME

            Case EditThemeSetting.SentencePart.PART_TYPE.RefNoDesc
                strName = DISP_REF_NO_DESC

            Case Else
                Return ""
        End Select
        Return clsUtil_CW.GetStringFormat(GRID_DISP_FMT, strName)

    End Function

    ''' <summary>
    ''' Blocks editing of the part column unless the row is a fixed phrase, so derived captions
    ''' cannot be overwritten.
    ''' </summary>
    Private Sub dgvParts_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) _
        Handles dgvParts.CellBeginEdit
        If e.ColumnIndex = COL_PART.Index Then
            If dgvParts(COL_TYPE.Index, e.RowIndex).Value <> EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the current row by removing it and reinserting the same row object at the neighboring
    ''' index. For example, moving row 3 up puts it at index 2. At the top or bottom edge nothing
    ''' changes.
    ''' </summary>
    Private Sub cmdUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click, cmdDown.Click
        Dim intRow As Integer
        Dim blnUp As Boolean = sender.Equals(cmdUp)
        Dim rowCur As DataGridViewRow = dgvParts.CurrentRow

        If rowCur Is Nothing Then
            Exit Sub
        End If

        intRow = rowCur.Index
        Dim intNewRow As Integer = intRow

        If blnUp Then
            If intRow = 0 Then
                Exit Sub
            End If
            intNewRow -= 1
        Else
            If intRow = dgvParts.Rows.Count - 1 Then
                Exit Sub
            End If
            intNewRow += 1
        End If

        dgvParts.Rows.Remove(rowCur)
        dgvParts.Rows.Insert(intNewRow, rowCur)
        ' Making the moved row current again lets repeated clicks keep moving the same row.
        dgvParts.CurrentCell = dgvParts(COL_PART.Index, intNewRow)
    End Sub

    Private Sub DeletePart()
        Dim rowCur As DataGridViewRow = dgvParts.CurrentRow

        If rowCur Is Nothing Then
            Exit Sub
        End If

        dgvParts.Rows.Remove(rowCur)

    End Sub


    Private Sub cmiAddComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiAddComponent.Click
        AddPart(EditThemeSetting.SentencePart.PART_TYPE.Component)
    End Sub


    Private Sub cmiAddName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiAddName.Click
        AddPart(EditThemeSetting.SentencePart.PART_TYPE.Name)
    End Sub


    Private Sub cmiAddRefNoDesc_Click(sender As Object, e As EventArgs) Handles cmiAddRefNoDesc.Click
        AddPart(EditThemeSetting.SentencePart.PART_TYPE.RefNoDesc)
    End Sub


    Private Sub cmiAddFixedPhrase_Click(sender As Object, e As EventArgs) Handles cmiAddFixedPhrase.Click
        AddPart(EditThemeSetting.SentencePart.PART_TYPE.FixedPhrase)
    End Sub

    ''' <summary>
    ''' A right-click makes the clicked cell current before the menu opens, so insert and delete act
    ''' on the row under the mouse. Header clicks (RowIndex &lt; 0) are ignored.
    ''' </summary>
    Private Sub dgvParts_CellMouseDown(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
        Handles dgvParts.CellMouseDown
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim cel As DataGridViewCell = dgvParts(e.ColumnIndex, e.RowIndex)
            If Not cel.Selected Then
                dgvParts.CurrentCell = cel
            End If
        End If
    End Sub

    Private Sub cmiDeletePart_Click(sender As System.Object, e As System.EventArgs) Handles cmiDeletePart.Click
        DeletePart()
    End Sub
End Class

Option Explicit On
Option Infer On

Imports Microsoft.Office.Interop
Imports Microsoft.Vbe.Interop
Imports Microsoft.Office.Core

Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' When a reference sign or name is inserted into the text.
    ''' </summary>
    Private Enum SIGN_NAME_INSERT_TIMING
        Enter = 0
        FixPeriod = 1
        FixPunc = 2
    End Enum


    ''' <summary>
    ''' Source of sign-name groups; Non selects no source.
    ''' </summary>
    Private Enum SIGN_NAME_IN_GROUP
        Non = 0
        Auto = 1
        Xml = 2
        Excel = 3
    End Enum

    ''' <summary>本文の項目（テキストが空でない）</summary>
    Private Function SignNotEmpty(item As clsPatStory_DocCommon_CW.PSItemData) As Boolean
        ' Concatenating with "" turns a Nothing text into an empty string before trimming, so an
        ' item without text counts as empty.
        Return clsUtil_CW.TrimMultiLine("" & item.Text) <> ""
    End Function

    ''' <summary>単字除外で外した組（一文字の名称）</summary>
    Private Function IsRestorePair(pair As SignPair) As Boolean
        ' Only a name of exactly one character counts; an empty name gives False.
        Return pair.m_strName.Length = 1
    End Function

    ''' <summary>符号の並べ替えキー</summary>
    Private Function GetSignNumSortKey(strSign As String) As clsPatStory_Common_CW_BL.SignNumSortKey
        Return New clsPatStory_Common_CW_BL.SignNumSortKey(strSign)
    End Function

    ''' <summary>出現数の並べ替えキー</summary>
    Private Function GetWordCountKey(wci As clsPatStory_Common_CW_BL.WordCountInfo) As Integer
        Return wci.Count
    End Function

    Private Function ToDocWordData(wci As clsPatStory_Common_CW_BL.WordCountInfo) As clsPatStoryCW_BL.DocWordData
        Return New clsPatStoryCW_BL.DocWordData(wci.Word, wci.Count)
    End Function

    ''' <summary>
    ''' 符号・名称のセル入力チェック（名称を空にする編集は取り消し、変更した行はユーザ編集とする）
    ''' </summary>
    Private Sub dgvWord_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvWord.CellValidating
        ' Edits are ignored while the grid is being filled by code or before the control has
        ' loaded, so only user edits can mark a row.
        If m_blnGridSetting OrElse Not m_blnLoaded Then Exit Sub
        If e.ColumnIndex <> COL_SIGN.Index AndAlso e.ColumnIndex <> COL_NAME.Index Then Exit Sub
        If dgvWord.Rows(e.RowIndex).IsNewRow Then Exit Sub
        Dim strBefore As String = "" & dgvWord(e.ColumnIndex, e.RowIndex).Value
        ' The new value is trimmed but the stored one is not, so a stored "box " retyped as "box "
        ' compares "box " with "box" and still marks the row edited.
        Dim strAfter As String = Trim("" & e.FormattedValue)
        If strBefore = strAfter Then Exit Sub
        ' Clearing a non-empty name is undone by restoring the old text, and the row is not
        ' marked. Signs may be cleared, and an already empty name may stay empty.
        If e.ColumnIndex = COL_NAME.Index AndAlso strBefore <> "" AndAlso strAfter = "" Then
            dgvWord.CancelEdit()
            dgvWord.EditingControl.Text = strBefore
            Exit Sub
        End If
        dgvWord(COL_EDITED.Index, e.RowIndex).Value = True
    End Sub

End Class 'ctrRefWords_CW

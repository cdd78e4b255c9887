' Shows a dialog that lists units found in a reference text, lets the user tick the ones to add,
' and hands back the ticked units. The constructor fills the grid through SetForm. SetForm strips
' bracketed 【…】 segments from the text, asks a helper for the units found in it, drops units the
' caller already passed in, and sorts the rest. OK runs CheckdgvUnits, which trims the unit cells
' and requires at least one tick before the dialog closes. The caller then reads Units, and can
' read NoData to learn that nothing was extracted.
Imports System.Text.RegularExpressions

Public Class dlgSelectUnitsCW

    Private Const TIP_ALL_CHECK As String = "作为追加对象选择全部的被提取单位。"
    Private Const TIP_ALL_UNCHECK As String = "取消已选择的被提取单位。"
    Private Const TIP_DOUBLE_CLICK_EDIT As String = "双击之后可以编辑内容。"

    ''' <summary>
    ''' Set to True only by SetForm, during construction, when no rows were produced. Callers can
    ''' check NoData before showing the dialog.
    ''' </summary>
    Private m_blnNoData As Boolean = False


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="strRef">インサート先</param>
    ''' <param name="astrUnits">対象単位</param>
    ''' <remarks></remarks>
    Public Sub New(strRef As String, ParamArray astrUnits() As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        tip.SetToolTip(cmdAllCheck, TIP_ALL_CHECK)
        tip.SetToolTip(cmdAllUnCheck, TIP_ALL_UNCHECK)
        tip.SetToolTip(cmdOK, "保存输入内容，并关闭界面")
        tip.SetToolTip(cmdCancel, "放弃输入内容，并关闭界面")

        '最初にDPI設定を行う
        clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(Me.dgvUnits)


        '追加画面の場合、フォームの各項目を初期値に設定する
        Call SetForm(strRef, astrUnits)

    End Sub


    ''' <summary>
    ''' 値アクセスプロパティ:データがない
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NoData As Boolean
        Get
            Return (m_blnNoData)
        End Get
    End Property

    ''' <summary>
    ''' 値アクセスプロパティ:単位
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Units() As String()
        Get
            ' Built from the grid on every read, so it reflects edits and the trimming done by
            ' CheckdgvUnits on OK.
            Dim lstReturn As New List(Of String)
            Dim strUnit As String

            For intRow As Integer = 0 To dgvUnits.Rows.Count - 1
                With dgvUnits.Rows(intRow)

                    If CBool(.Cells(COL_ADD.Index).Value) Then

                        ' Concatenating with "" turns an empty (Nothing) cell into "", so such
                        ' rows are skipped instead of failing.
                        strUnit = "" & .Cells(COL_UNIT.Index).Value

                        If strUnit <> "" Then
                            ' Keeps the first occurrence of a unit and its grid order. Ticked rows
                            ' "kg", "g", "kg" yield {"kg", "g"}.
                            If Not (lstReturn.Exists(Function(x) As Boolean
                                                         Return (x = strUnit)
                                                     End Function)) Then
                                lstReturn.Add(strUnit)
                            End If
                        End If

                    End If

                End With
            Next

            Return (lstReturn.ToArray())
        End Get
    End Property


    '=========================================================================================
    '　クラスプライベートメソッド
    '=========================================================================================

    ''' <summary>
    ''' 全選択ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdAllCheck_Click(sender As Object, e As EventArgs) Handles cmdAllCheck.Click

        Try

            'チェックを入れる
            Call SetAllCheck(True)

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectUnitsW.cmdAllCheck_Click", ex)
        End Try


    End Sub

    ''' <summary>
    ''' 全選択解除ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdAllUnCheck_Click(sender As Object, e As EventArgs) Handles cmdAllUnCheck.Click

        Try

            'チェックを外す
            Call SetAllCheck(False)

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectUnitsW.cmdAllUnCheck_Click", ex)
        End Try


    End Sub

    ''' <summary>
    ''' OK（追加）ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' When the check fails, DialogResult stays unset and the form remains open for correction.
        Try

            'データグリッドでの入力チェックが正常の場合
            If CheckdgvUnits() Then

                'OK返却
                Me.DialogResult = DialogResult.OK

                '画面を閉じる
                Me.Close()

            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectUnitsW.cmdOK_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' CheckBox変更イベントが即時反映するように
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvUnits_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvUnits.CurrentCellDirtyStateChanged

        Try

            ' Commits a checkbox edit as soon as it is toggled. Without this, the cell Value would
            ' keep its old state until the cell leaves edit mode.
            If dgvUnits.IsCurrentCellDirty = True AndAlso
               TypeOf dgvUnits.Columns(dgvUnits.CurrentCell.ColumnIndex) Is DataGridViewCheckBoxColumn Then

                'チェックボックスの変更をすぐに確定する
                dgvUnits.CommitEdit(DataGridViewDataErrorContexts.Commit)

            End If

        Catch ex As Exception
            Call clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectUnitsW.dgvUnits_CurrentCellDirtyStateChanged", ex)
        End Try

    End Sub

    '=========================================================================================
    '　クラスプライベートメソッド
    '=========================================================================================

    ''' <summary>
    ''' フォームセット
    ''' </summary>
    ''' <param name="strRef">インサート先</param>
    ''' <param name="astrUnits">対象単位</param>
    ''' <remarks></remarks>
    Private Sub SetForm(strRef As String, ParamArray astrUnits() As String)

        Dim strTarget As String = ""
        Dim lstUnitText As List(Of clsPatStory_Common_CW_BL.UnitTextInfo)

        'gridView をクリアする
        dgvUnits.Rows.Clear()

        'extract to remove the delete part
        strTarget = strRef
        ' Removes each 【…】 segment together with its contents, so "ab【cd】e" becomes "abe" before
        ' units are searched.
        Dim RemoveInstancePattern2 As String = "【[^】]*】"
        ' Concatenating with "" turns a Nothing reference into "", so Regex.Replace always
        ' receives a string.
        strTarget = Regex.Replace(String.Concat("", strTarget), RemoveInstancePattern2, "")

        ' Excludes units already present in astrUnits and sorts the remainder with the default
        ' string comparer.
        lstUnitText = clsPatStory_Common_CW_BL.GetUnitInDoc(strTarget) _
                            .Where(Function(c) Not (astrUnits.Contains(c.Unit))) _
                            .OrderBy(Function(c) c.Unit) _
                            .ToList()

        For intLoop As Integer = 0 To lstUnitText.Count - 1 Step 1
            With lstUnitText(intLoop)
                ' Values are positional and must match the column order: add checkbox, unit,
                ' sample. Every row starts unticked.
                dgvUnits.Rows.Add(False, .Unit, .Sample)
                With dgvUnits.Rows(dgvUnits.Rows.Count - 1)
                    ' The unit cell is editable, so the user may change or blank it before OK.
                    .Cells(COL_UNIT.Index).ToolTipText = TIP_DOUBLE_CLICK_EDIT
                    .Cells(COL_SAMPLE.Index).ToolTipText = ""
                End With

            End With
        Next

        ' The message appears during construction, before the caller shows the dialog.
        If dgvUnits.Rows.Count = 0 Then

            'エラーメッセージ
            Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Asterisk, "确认", "无法抽取{0}。", "数量単位")

            '捉捉不到数量单位
            m_blnNoData = True

        End If

    End Sub

    ''' <summary>
    ''' 全てチェックする、全て外す
    ''' </summary>
    ''' <param name="blnVal">値</param>
    ''' <remarks></remarks>
    Private Sub SetAllCheck(blnVal As Boolean)

        ' Writes the cell values directly, so the change takes effect without going through the
        ' dirty-state commit.
        For intRow As Integer = 0 To dgvUnits.Rows.Count - 1
            dgvUnits.Rows(intRow).Cells(COL_ADD.Index).Value = blnVal
        Next

    End Sub

    ''' <summary>
    ''' データグリッドの入力チェック
    ''' </summary>
    ''' <returns>チェック結果</returns>
    ''' <remarks></remarks>
    Private Function CheckdgvUnits() As Boolean

        Dim blnReturn As Boolean = False
        Dim strUnit As String = ""

        ' Walks every row, not only ticked ones, so all unit cells are normalised before Units is
        ' read.
        For intRow As Integer = 0 To dgvUnits.Rows.Count - 1

            With dgvUnits.Rows(intRow)

                '前後の余分なスペースをトリム
                strUnit = Trim("" & .Cells(COL_UNIT.Index).Value)

                ' Writing the trimmed value back means " kg " is returned as "kg" by Units.
                .Cells(COL_UNIT.Index).Value = strUnit

                ' A blank unit is unticked so it can neither satisfy the check nor be returned.
                If strUnit = "" Then
                    .Cells(COL_ADD.Index).Value = False
                End If

                '1つでも追加が有ればOK
                blnReturn = ((blnReturn = True) OrElse (CBool(.Cells(COL_ADD.Index).Value) = True))

            End With

        Next

        ' The message names the add column by its header text, so renaming the header changes the
        ' prompt.
        If Not (blnReturn) Then
            Call clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.Asterisk, "输入错误", "请选择""{0}""。", COL_ADD.HeaderText)
        End If

        Return (blnReturn)

    End Function

End Class

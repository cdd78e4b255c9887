' Supplies a grid column whose cells hold Decimal values and are edited with a spin box. The
' column hands the grid a spin-box cell as its template. When a cell enters edit mode, the grid
' creates or reuses the control named by the cell's EditType, and the cell's
' InitializeEditingControl copies its Minimum, Maximum and current value onto it. While the user
' edits, the control raises its changed flag and marks the grid's current cell dirty. On commit,
' the grid reads the control's formatted value back through the cell's ParseFormattedValue, which
' turns it into a Decimal.
Imports System
Imports System.Security.Permissions

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization

Imports System.Runtime.CompilerServices

' *** DataGridView カラムヘッダー項目追加用クラス ***
''' <summary>
''' Grid column whose cells are edited with a spin box.
''' </summary>
Public Class DataGridViewNumericUpDownColumn
    Inherits DataGridViewColumn

    ''' <summary>
    ''' Cells of this column are created from the template passed here, a spin-box cell whose limits
    ''' start at 0 and 1000.
    ''' </summary>
    Public Sub New()
        MyBase.New(New DataGridViewNumericUpDownCell())
    End Sub

    ''' <summary>
    ''' Passes the template straight to the base class without checking the type of the assigned
    ''' cell.
    ''' </summary>
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            MyBase.CellTemplate = value
        End Set
    End Property

End Class

Public Class DataGridViewNumericUpDownCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' These limits are copied onto the spin box each time editing starts; nothing in the cell
    ''' clamps a value stored outside editing.
    ''' </summary>
    Public Property Maximum() As Decimal = 1000

    Public Property Minimum() As Decimal = 0

    Public Overrides Sub InitializeEditingControl( _
                            ByVal rowIndex As Integer, _
                            ByVal initialFormattedValue As Object, _
                            ByVal dataGridViewCellStyle As DataGridViewCellStyle)

        ' Base initialization runs first; the cast below relies on EditType having made the grid
        ' create this spin-box control.
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)

        'EditingControlにアクセス
        Dim ctl As NumericUpDownCellEditingControl = DirectCast(DataGridView.EditingControl, NumericUpDownCellEditingControl)

        '値を設定
        ctl.Maximum = Maximum
        ' The limits are set before the value because NumericUpDown refuses a Value outside
        ' Minimum..Maximum; a stored 1500 with the default limits of 0 and 1000 would be rejected
        ' at the assignment below.
        ctl.Minimum = Minimum
        ' A cell with no value leaves the reused control holding its previous value; otherwise the
        ' stored value goes through its text, so it must be text that Decimal.Parse accepts under
        ' the current culture.
        If Me.Value IsNot Nothing Then
            ctl.Value = Decimal.Parse(Me.Value.ToString())
        End If
    End Sub

    ''' <summary>
    ''' The grid builds or reuses a control of this type whenever a cell of this column starts
    ''' editing.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get
            'セルが編集状態のときに使用されるコントロールの型を返す
            Return GetType(NumericUpDownCellEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' Decimal is the target type the base parsing converts edited text into.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            'セルのデータ型を返す
            Return GetType(Decimal)
        End Get
    End Property

    ''' <summary>
    ''' A new row shows 0, which lies inside the default range of 0 to 1000.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            '新しい行のときに表示される初期値を返す
            Return Decimal.Zero
        End Get
    End Property

    ''' <summary>
    ''' The formatted value arriving here is the control's Decimal (see
    ''' EditingControlFormattedValue), so it is first turned into text, and the base converts that
    ''' text into ValueType, Decimal.
    ''' </summary>
    Public Overrides Function ParseFormattedValue( _
                            ByVal formattedValue As Object, _
                            ByVal cellStyle As DataGridViewCellStyle, _
                            ByVal formattedValueTypeConverter As TypeConverter, _
                            ByVal valueTypeConverter As TypeConverter) As Object

        '値をDecimal型に変換して返す
        Return MyBase.ParseFormattedValue(formattedValue.ToString(), _
                                      cellStyle, _
                                      formattedValueTypeConverter, _
                                      valueTypeConverter)
    End Function

End Class

''' <summary>
''' Spin box used as the grid's editor; it keeps the grid, the row index and the changed flag that
''' the grid assigns through the interface members.
''' </summary>
Class NumericUpDownCellEditingControl
    Inherits NumericUpDown
    Implements IDataGridViewEditingControl

    Private DataGridView As DataGridView
    ''' <summary>
    ''' Set by OnValueChanged; the grid reads and resets it through EditingControlValueChanged.
    ''' </summary>
    Private valueIsChanged As Boolean = False '値が変更されたかを示す値
    Private rowIndex As Integer

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        'Cell.EditType に設定された 型の値を、Cell.ValueType に設定された型に変換し設定する
        Get
            '現在のコントロールの値を返す
            Return Me.Value
        End Get
        Set(ByVal value As Object)
            '値を設定する
            Dim newValue As String = CType(value, String)

            ' A String compared with Nothing in Visual Basic treats Nothing as empty, so both a
            ' null and an empty string leave the current value unchanged; any other text must
            ' parse as a Decimal.
            If newValue <> Nothing Then
                Me.Value = Decimal.Parse(newValue)
            End If
        End Set
    End Property

    Public Function GetEditingControlFormattedValue( _
                            ByVal context As DataGridViewDataErrorContexts _
                        ) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        ' Returns the same Decimal for every context, so display, parsing and commit all see the
        ' raw value.
        Return EditingControlFormattedValue
    End Function


    ''' <summary>
    ''' Only the font is carried over; the colours and alignment of the cell style are not applied
    ''' to the spin box.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) _
                        Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        'セルのスタイルを編集コントロールに適用する
        Me.Font = dataGridViewCellStyle.Font
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndex
        End Get
        Set(ByVal value As Integer)
            rowIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Masking with Keys.KeyCode ignores modifiers, so Shift+Up still counts as Up. The arrow keys
    ''' stay with the spin box so Up and Down step the value. Every other key returns False whatever
    ''' dataGridViewWantsInputKey says.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean _
       Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        '指定されたキーがコントロールに必要な入力キーかどうかを返す
        Select Case key And Keys.KeyCode
        Case Keys.Left, Keys.Up, Keys.Down, Keys.Right
        Return True
        Case Else
        Return False
        End Select
    End Function


    ''' <summary>
    ''' Left empty, so selectAll is ignored and the text is neither selected nor reset when editing
    ''' begins.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) _
                        Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        '編集のために編集コントロールの準備をする
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean _
                        Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        '値が変更されたときに編集コントロールの位置を変更する必要があるか返す
        Get
            ' The control's size does not depend on its value, so the grid never repositions it
            ' when the value changes.
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As DataGridView _
                        Implements IDataGridViewEditingControl.EditingControlDataGridView
        '編集コントロールが使われるDataGridViewを取得または設定する
        Get
            Return DataGridView
        End Get
        Set(ByVal value As DataGridView)
            DataGridView = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean _
                        Implements IDataGridViewEditingControl.EditingControlValueChanged
        '編集コントロールの値が変更されたかを示す値を取得または設定する
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor _
                        Implements IDataGridViewEditingControl.EditingPanelCursor
        'セル編集時に表示するマウスポインタを取得する
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' NotifyCurrentCellDirty(True) tells the grid that the current cell holds an uncommitted edit,
    ''' so the new value is later committed through ParseFormattedValue; the base call then raises
    ''' ValueChanged. Value assignments made in InitializeEditingControl also land here whenever
    ''' they change the value.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(ByVal eventargs As System.EventArgs)
        '値が変更された時イベントを発生させる
        valueIsChanged = True
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub

End Class

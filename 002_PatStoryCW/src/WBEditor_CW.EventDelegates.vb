' Declares a three-state suffix value (-1, 0 meaning none, 1) and the delegate signatures for this
' control's element, attribute item, editor and body-load notifications; most pass plain
' EventArgs, while attribute edits and key presses carry their own argument types.
Partial Public Class WBEditor_CW
    Inherits UserControl

    Public Enum SUFFIX_TYPE
        SubType = -1
        None = 0
        SupType = 1
    End Enum

#Region "Events"

    Public Delegate Sub ElementMouseRightButtonDownEventHandler(sender As Object, e As EventArgs)

    Public Delegate Sub AttributeItemDoubleClickEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub AttributeItemEditedEventHandler(sender As Object, e As AttributeItemEditedEventArgs)

    Public Delegate Sub EditorKeyDownEventHandler(sender As Object, e As EditorKeyDownEventArgs)
    Public Delegate Sub EditorOperatedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub BodyLoadedEventHandler(sender As Object, e As EventArgs)

#End Region ' Events


End Class

' Provides a panel that holds many stacked controls but keeps only a window of them attached, plus
' a menu item whose enabled state also hides or shows its sub-items. ExFlowLayoutPanel records
' every added control in a master list, and UpdateControl rebuilds the attached window around a
' target control. Handlers on the first and last attached controls call UpdateControl again when
' the window edge scrolls into view. The m_blnInnerExec flag keeps the rebuild's own add and
' remove events from changing the master list. Automatic scrolling to focused controls is blocked
' except during ScrollControlIntoView.
Imports System.Windows.Forms

Namespace PatStoryCommon
    Public Class ExFlowLayoutPanel
        Inherits FlowLayoutPanel

        Public Enum TARGET_CTRL_TYPE
            All
            IntoView
        End Enum

        ''' <summary>
        ''' Master list of every control ever added, in order; Controls holds only a contiguous
        ''' slice of it.
        ''' </summary>
        Private m_lstCtr As New List(Of Control)
        Private m_blnEmpty As Boolean = True
        Private m_intFirstIdx As Integer = 0
        Private m_intLastIdx As Integer = 0
        ''' <summary>
        ''' True while UpdateControl swaps controls, so the add and remove handlers leave m_lstCtr
        ''' alone.
        ''' </summary>
        Private m_blnInnerExec As Boolean = False
        Private m_ctrScroll As Control = Nothing
        ''' <summary>
        ''' Lets ScrollToControl do a real scroll only while ScrollControlIntoView is running.
        ''' </summary>
        Private m_AutoScrollControlIntoView As Boolean = False

        Public Function GetAllControls() As List(Of Control)
            Return m_lstCtr
        End Function

        Public Function GetTargetControls(typ As TARGET_CTRL_TYPE, Optional tCtr As Type = Nothing) As List(Of Control)
            Dim lst As List(Of Control)
            If typ = TARGET_CTRL_TYPE.IntoView Then
                ' Visible means the control overlaps the band from 0 to Height; only attached
                ' controls are checked.
                lst = (From c As Control In Controls Where c.Bottom > 0 AndAlso c.Top < Height).ToList
            Else
                lst = New List(Of Control)
                lst.AddRange(m_lstCtr)
            End If
            ' Exact type match only, so subclasses of tCtr are excluded.
            If tCtr IsNot Nothing Then lst = (From c As Control In lst Where c.GetType Is tCtr).ToList
            Return lst
        End Function

        Public Function GetFirstControlsIntoView(Optional tCtr As Type = Nothing) As Control
            Dim lst As List(Of Control) = GetTargetControls(TARGET_CTRL_TYPE.IntoView, tCtr)
            Select Case lst.Count
                Case 0 : Return Nothing
                Case 1 : Return lst(0)
                Case Else

                    ' First choice is the topmost control that is wholly visible.
                    Dim lst2 As List(Of Control) =
                        (From c As Control In lst Where c.Top >= 0 AndAlso c.Bottom <= Height Order By c.Top).
                            ToList
                    If lst2.Count > 0 Then
                        Return lst2(0)
                    Else
                        ' Next is the topmost control whose visible part covers more than 40% of
                        ' the panel: with Height 500, Top 250 gives 0.5 and qualifies, but Top 350
                        ' gives 0.3 and does not.
                        Dim lst3 As List(Of Control) =
                            (From c As Control In lst Where c.Top >= 0 AndAlso (Height - c.Top) / Height > 0.4 Order By c.Top).
                                ToList
                        If lst3.Count > 0 Then
                            Return lst3(0)
                        Else
                            ' Last resort is the control that shows the most pixels, as measured
                            ' by GetHeightIntoView.
                            Return (From c As Control In lst Order By GetHeightIntoView(c) Descending).FirstOrDefault
                        End If
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Visible height, capped at the panel height: with Height 400, Top -100 and Bottom 150,
        ''' this returns 150.
        ''' </summary>
        Private Function GetHeightIntoView(ctr As Control) As Integer
            If ctr.Top < 0 Then
                Return Math.Min(ctr.Bottom, Height)
            ElseIf ctr.Bottom > Height Then
                Return Math.Min(Height - ctr.Top, Height)
            Else
                Return Math.Min(ctr.Height, Height)
            End If
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' The master list is copied first because disposing an attached control removes it,
            ' which also removes it from m_lstCtr through ControlRemoved. Controls that are not
            ' attached would not be disposed by the base class.
            Dim lst As New List(Of Control)
            lst.AddRange(m_lstCtr)
            For Each c In lst
                If c IsNot Nothing Then
                    Try
                        c.Dispose()
                    Catch ex As Exception
                    End Try
                End If
            Next
            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Function ScrollToControl(ctr As Control) As Point
            If m_AutoScrollControlIntoView Then Return MyBase.ScrollToControl(ctr)
            ' Returning the current offset keeps the view still when focus moves to a control.
            Return New Point(-HorizontalScroll.Value, -VerticalScroll.Value)
        End Function

        Public Sub ScrollControlIntoView(ctr As Control)
            Try
                m_AutoScrollControlIntoView = True
                ' A detached control is first made the centre of a rebuilt window, so that it is
                ' attached before the base class scrolls to it.
                If Not Controls.Contains(ctr) Then
                    RemoveTopBottomCtrlHandler()
                    UpdateControl(ctr)
                End If
                MyBase.ScrollControlIntoView(ctr)
            Finally
                m_AutoScrollControlIntoView = False
            End Try
        End Sub

        Public Sub RemoveAllControls()
            Controls.Clear()
            m_lstCtr.Clear()
        End Sub

        Public Sub UpdateControl(Optional ctrTarget As Control = Nothing)
            Dim pnt As Point = Nothing
            ' With no argument, the window is centred on the first control whose bottom is below
            ' the top edge.
            If ctrTarget Is Nothing Then ctrTarget = GetTargetCtrl()
            Try
                SuspendLayout()
                m_blnInnerExec = True
                If ctrTarget Is Nothing Then Return
                Dim lstNew As New List(Of Control)
                Dim intCtrSize As Integer = 0
                Dim blnTop As Boolean = True
                Dim blnBtm As Boolean = True
                Dim blnTopBreak As Boolean = True
                Dim blnBtmBreak As Boolean = True
                Dim intTotal As Integer = m_lstCtr.Count - 1
                Dim intCc As Integer = Controls.Count - 1
                Dim c1 As Control = Controls(0)
                Dim c2 As Control = Controls(intCc)
                Dim intFirstIdx As Integer = m_lstCtr.IndexOf(c1)
                Dim intLastIdx As Integer = m_lstCtr.IndexOf(c2)
                Dim intTargetIdx As Integer = m_lstCtr.IndexOf(ctrTarget)
                Dim intIdxMax As Integer = Math.Max(intTargetIdx, intTotal - intTargetIdx)
                Dim topCtrl As Boolean = False
                Dim bottomCtrl As Boolean = False
                ' Records where the target sits now, so the scroll offset can be corrected after
                ' the rebuild.
                If Controls.Contains(ctrTarget) Then pnt = New Point(ctrTarget.Location.X, ctrTarget.Location.Y)

                lstNew.Add(ctrTarget)
                ' Walks outward from the target, one before and one after on each pass. KeepCtrl
                ' charges each side against one shared 30000 pixel budget. Once a side is refused,
                ' it stops taking controls but is marked as cut short.
                For i As Integer = 1 To intIdxMax
                    If blnTop Then
                        Dim intBefore As Integer = intTargetIdx - i
                        If intBefore < 0 Then
                            blnTop = False
                        Else
                            Dim ctrBefore As Control = m_lstCtr(intBefore)
                            If blnTopBreak Then blnTopBreak = KeepCtrl(ctrBefore, intCtrSize)
                            If blnTopBreak Then
                                lstNew.Insert(0, ctrBefore)
                            Else
                                topCtrl = True
                            End If
                        End If
                    End If

                    If blnBtm Then
                        Dim intAfter As Integer = intTargetIdx + i
                        If intAfter > intTotal Then
                            blnBtm = False
                        Else
                            Dim ctrAfter As Control = m_lstCtr(intAfter)
                            If blnBtmBreak Then blnBtmBreak = KeepCtrl(ctrAfter, intCtrSize)
                            If blnBtmBreak Then
                                lstNew.Add(ctrAfter)
                            Else
                                bottomCtrl = True
                            End If
                        End If
                    End If
                Next
                ' The new slice replaces the old one. m_blnInnerExec keeps m_lstCtr unchanged
                ' while this happens.
                Controls.Clear()
                For i As Integer = 0 To lstNew.Count - 1
                    Dim ctr As Control = lstNew(i)
                    Controls.Add(ctr)
                    If i < lstNew.Count - 1 Then
                        ' A flow break after each control except the last stacks them one per row.
                        SetFlowBreak(ctr, True)
                    End If
                Next

                Dim ctrFirst As Control = Controls(0)
                Dim ctrEnd As Control = Controls(Controls.Count - 1)
                ' Only a cut-short edge gets a watcher, which extends the window once that edge
                ' comes into view.
                If topCtrl Then AddHandler ctrFirst.LocationChanged, AddressOf TopCtrl_LocationChanged
                If bottomCtrl Then AddHandler ctrEnd.LocationChanged, AddressOf BottomCtrl_LocationChanged

            Finally
                ResumeLayout()
                If ctrTarget IsNot Nothing AndAlso pnt <> Nothing Then
                    ' Shifts the scroll by the distance the target moved, so it stays in the same
                    ' place on screen.
                    AutoScrollPosition = New Point(-AutoScrollPosition.X + ctrTarget.Location.X - pnt.X, -AutoScrollPosition.Y + ctrTarget.Location.Y - pnt.Y)
                End If
                m_blnInnerExec = False
            End Try
        End Sub

        Private Sub ExFlowLayoutPanel_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
            If Not m_blnInnerExec Then
                m_lstCtr.Add(e.Control)
            End If
            ' A flow break on every control stacks them one per row.
            SetFlowBreak(e.Control, True)
        End Sub

        Private Sub ExFlowLayoutPanel_ControlRemoved(sender As Object, e As ControlEventArgs) Handles Me.ControlRemoved
            If Not m_blnInnerExec Then
                m_lstCtr.Remove(e.Control)
            End If
        End Sub

        Private Sub TopCtrl_LocationChanged(sender As Object, e As EventArgs)
            If m_blnInnerExec Then Return
            Dim ctr As Control = DirectCast(sender, Control)
            ' The top control has scrolled into view, so earlier controls may be needed.
            If ctr.Bottom > 0 Then
                RemoveTopBottomCtrlHandler()
                UpdateControl()
            End If
        End Sub

        Private Sub BottomCtrl_LocationChanged(sender As Object, e As EventArgs)
            If m_blnInnerExec Then Return
            Dim ctr As Control = DirectCast(sender, Control)
            If ctr.Top < Height Then
                RemoveTopBottomCtrlHandler()
                UpdateControl()
            End If
        End Sub

        Private Function KeepCtrl(ctr As Control, ByRef intViewSize As Integer) As Boolean
            Dim intMaxSize As Integer = 30000
            ' Refuses the control if the running total would go over 30000 pixels, and leaves the
            ' total unchanged in that case.
            If intViewSize + ctr.Height > intMaxSize Then Return False
            intViewSize += ctr.Height
            Return True
        End Function

        Private Function GetTargetCtrl() As Control
            Return (From c As Control In Controls
                     Where c.Location.Y + c.Height > 0).FirstOrDefault
        End Function

        Private Sub RemoveTopBottomCtrlHandler()
            ' RemoveHandler does nothing if the handler was not attached, so both edges can be
            ' detached without checking first.
            RemoveHandler Controls(0).LocationChanged, AddressOf TopCtrl_LocationChanged
            RemoveHandler Controls(Controls.Count - 1).LocationChanged, AddressOf BottomCtrl_LocationChanged
        End Sub
    End Class

    Public Class ExToolStripMenuItem
        Inherits ToolStripMenuItem

        Public Sub New()
        End Sub

        Public Sub New(strText As String)
            MyBase.New(strText)
        End Sub

        Private m_objVal As Object
        Public Property Value As Object
            Get
                Return m_objVal
            End Get
            Set(value As Object)
                m_objVal = value
            End Set
        End Property

        Public Overrides Property Enabled As Boolean
            Get
                Return MyBase.Enabled
            End Get
            Set(value As Boolean)
                MyBase.Enabled = value
                ' Disabling also hides every sub-item by setting Available, and enabling shows
                ' them all again.
                For Each item As ToolStripItem In DropDownItems.OfType(Of ToolStripItem)
                    item.Available = value
                Next
            End Set
        End Property

        Public Overrides ReadOnly Property HasDropDownItems As Boolean
            Get
                ' While disabled, the sub-items are hidden, so they are counted directly to report
                ' that the item still has a submenu.
                If Me.Enabled Then
                    Return MyBase.HasDropDownItems
                Else
                    Return Me.DropDownItems.Count > 0
                End If
            End Get
        End Property
    End Class

End Namespace

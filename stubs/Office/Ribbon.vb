' Stand-in for the Office Tools ribbon model (Microsoft.Office.Tools.Ribbon), which can't be had here.
' Only the members the add-in calls; RibbonManager is how the host loads the ribbons and raises the controls' events.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Microsoft.Office.Tools.Ribbon

    Public Delegate Sub RibbonControlEventHandler(sender As Object, e As RibbonControlEventArgs)
    Public Delegate Sub RibbonUIEventHandler(sender As Object, e As RibbonUIEventArgs)

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public ReadOnly Property Control As RibbonControl
        Friend Sub New(control As RibbonControl)
            Me.Control = control
        End Sub
    End Class

    ''' <summary>
    ''' Carries no members in this stub, whereas the Office Tools RibbonUIEventArgs exposes the
    ''' RibbonUI object to Load handlers.
    ''' </summary>
    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Interface RibbonComponent
        Property Name As String
        ReadOnly Property Parent As RibbonComponent
        ReadOnly Property Ribbon As RibbonBase
    End Interface

    Public Enum RibbonControlIdType
        [Custom] = 0
        Office = 1
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType = RibbonControlIdType.Custom
        Public Property OfficeId As String = ""
    End Class

    ''' <summary>リボンの部品の集まり（加えた部品の Parent を設定する）</summary>
    Public Class RibbonComponentCollection(Of T As RibbonControl)
        Inherits Collection(Of T)
        Private ReadOnly m_owner As RibbonComponent

        Friend Sub New(owner As RibbonComponent)
            m_owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            If item IsNot Nothing Then item.m_parent = m_owner
        End Sub
    End Class

    Public MustInherit Class RibbonControl
        Implements RibbonComponent
        Friend m_parent As RibbonComponent

        Public Property Name As String = "" Implements RibbonComponent.Name
        Public Property Label As String = ""
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Tag As Object

        Public ReadOnly Property Parent As RibbonComponent Implements RibbonComponent.Parent
            Get
                Return m_parent
            End Get
        End Property

        Public ReadOnly Property Ribbon As RibbonBase Implements RibbonComponent.Ribbon
            Get
                Return If(m_parent Is Nothing, Nothing, m_parent.Ribbon)
            End Get
        End Property

        ''' <summary>
        ''' SuspendLayout, ResumeLayout and PerformLayout have empty bodies here, and performLayout
        ''' is ignored, so designer code that calls them changes nothing. In Office Tools they
        ''' suspend, resume and force the control's layout logic.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(Optional performLayout As Boolean = True)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonControl
        Public ReadOnly Property Groups As RibbonComponentCollection(Of RibbonGroup)
        Public ReadOnly Property ControlId As New RibbonControlId

        Friend Sub New()
            Groups = New RibbonComponentCollection(Of RibbonGroup)(Me)
        End Sub
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl
        Public ReadOnly Property Items As RibbonComponentCollection(Of RibbonControl)

        Friend Sub New()
            Items = New RibbonComponentCollection(Of RibbonControl)(Me)
        End Sub
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Event Click As RibbonControlEventHandler
        Public Property Image As Drawing.Image
        Public Property ShowImage As Boolean
        Public Property ShowLabel As Boolean = True
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property ScreenTip As String = ""
        Public Property SuperTip As String = ""

        Friend Overridable Sub OnClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonCheckBox
        Inherits RibbonControl
        Public Event Click As RibbonControlEventHandler
        Public Property Checked As Boolean

        Friend Sub OnClick()
            Checked = Not Checked
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonDropDownItem
        Public Property Label As String = ""
        Public Property Tag As Object
    End Class

    Public Class RibbonDropDown
        Inherits RibbonControl
        Public Event SelectionChanged As RibbonControlEventHandler
        Public ReadOnly Property Items As New List(Of RibbonDropDownItem)
        Public Property ShowItemImage As Boolean = True
        Public Property ShowLabel As Boolean = True
        Public Property SizeString As String = ""
        Private m_item As RibbonDropDownItem

        Public Property SelectedItem As RibbonDropDownItem
            Get
                If m_item Is Nothing AndAlso Items.Count > 0 Then Return Items(0)
                Return m_item
            End Get
            Set(value As RibbonDropDownItem)
                m_item = value
            End Set
        End Property

        Public Property SelectedItemIndex As Integer
            Get
                Return Items.IndexOf(SelectedItem)
            End Get
            Set(value As Integer)
                m_item = Items(value)
            End Set
        End Property

        Friend Sub OnSelect(item As RibbonDropDownItem)
            m_item = item
            RaiseEvent SelectionChanged(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonMenu
        Inherits RibbonControl
        Public ReadOnly Property Items As RibbonComponentCollection(Of RibbonControl)
        Public Property Image As Drawing.Image
        Public Property ShowImage As Boolean
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property ScreenTip As String = ""
        Public Property SuperTip As String = ""

        Friend Sub New()
            Items = New RibbonComponentCollection(Of RibbonControl)(Me)
        End Sub
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    ''' <summary>
    ''' A class that can be built with New here, whereas Office Tools declares RibbonFactory as an
    ''' interface. Each RibbonBase constructed with a factory adds itself to m_ribbons, which is the
    ''' list GetRibbon searches.
    ''' </summary>
    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function
        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function
        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
        Public Function CreateRibbonCheckBox() As RibbonCheckBox
            Return New RibbonCheckBox
        End Function
        Public Function CreateRibbonDropDown() As RibbonDropDown
            Return New RibbonDropDown
        End Function
        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem
        End Function
        Public Function CreateRibbonMenu() As RibbonMenu
            Return New RibbonMenu
        End Function
        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator
        End Function

        ''' <summary>このファクトリで作られたリボン</summary>
        Friend ReadOnly m_ribbons As New List(Of RibbonBase)
    End Class

    ''' <summary>リボン（デザイナーのクラスの基底）</summary>
    Public Class RibbonBase
        Inherits Component
        Implements RibbonComponent

        Private ReadOnly m_factory As RibbonFactory

        Public Event Load As RibbonUIEventHandler

        Public Sub New(factory As RibbonFactory)
            m_factory = factory
            Tabs = New RibbonComponentCollection(Of RibbonTab)(Me)
            factory.m_ribbons.Add(Me)
        End Sub

        Public ReadOnly Property Factory As RibbonFactory
            Get
                Return m_factory
            End Get
        End Property

        Public ReadOnly Property Tabs As RibbonComponentCollection(Of RibbonTab)
        Public Property Name As String = "" Implements RibbonComponent.Name
        Public Property RibbonType As String = ""

        ''' <summary>リボンは最上位なので Nothing</summary>
        Public ReadOnly Property Parent As RibbonComponent Implements RibbonComponent.Parent
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Ribbon As RibbonBase Implements RibbonComponent.Ribbon
            Get
                Return Me
            End Get
        End Property

        Friend Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly m_factory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            m_factory = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return m_factory.m_ribbons.OfType(Of T)().FirstOrDefault()
        End Function
    End Class

    ''' <summary>ホスト用：add-in のリボンの Load と、コントロールのクリック・選択</summary>
    Public Class RibbonManager
        Public ReadOnly Property Ribbons As RibbonBase()

        Friend Sub New(ribbons As RibbonBase())
            Me.Ribbons = ribbons
        End Sub

        Public Sub OnLoad()
            For Each rbn As RibbonBase In Ribbons
                rbn.OnLoad()
            Next
        End Sub

        ''' <summary>ボタン・チェックボックスを押す（ドロップダウンは item を選ぶ）</summary>
        Public Sub OnAction(control As RibbonControl, Optional item As RibbonDropDownItem = Nothing)
            If Not control.Enabled Then Return
            If TypeOf control Is RibbonButton Then
                DirectCast(control, RibbonButton).OnClick()
            ElseIf TypeOf control Is RibbonCheckBox Then
                DirectCast(control, RibbonCheckBox).OnClick()
            ElseIf TypeOf control Is RibbonDropDown Then
                DirectCast(control, RibbonDropDown).OnSelect(item)
            End If
        End Sub
    End Class

End Namespace

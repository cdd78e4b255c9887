' Adds an untyped Value slot to a standard menu item and ties its children to its enabled state.
' Setting Enabled copies the same flag into each drop-down child's Available property.
' HasDropDownItems counts the raw child collection while the item is disabled, because the
' children are unavailable at that point.
Imports System.Windows.Forms
Imports System.Windows

Namespace PatStoryCommon

Public Class ExToolStripMenuItem
    Inherits ToolStripMenuItem

#Region "フィールド"
    Private m_objVal As Object
#End Region

#Region "プロパティ"
    Public Property Value() As Object
        Get
            Return Me.m_objVal
        End Get
        Set(ByVal value As Object)
            Me.m_objVal = value
        End Set
    End Property

    Public Overrides Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value

            For Each item As ToolStripItem In Me.DropDownItems.OfType(Of ToolStripItem)()
                item.Available = value
            Next
        End Set
    End Property

    Public Overrides ReadOnly Property HasDropDownItems() As Boolean
        Get
            If Me.Enabled Then
                Return MyBase.HasDropDownItems
            Else
                ' When disabled, the children were hidden by the Enabled setter, so this counts
                ' them directly instead of relying on the base check.
                Return Me.DropDownItems.Count > 0
            End If
        End Get
    End Property

#End Region   'プロパティの終了

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strText As String)
        MyBase.New(strText)
    End Sub

#End Region   'コンストラクタの終了

End Class

End Namespace

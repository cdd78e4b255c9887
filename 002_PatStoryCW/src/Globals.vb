' Holds shared, process-wide references: the add-in object and the Word application factory, each
' of which can be assigned once, plus a ribbon collection built lazily from that factory. A second
' assignment to either settable property throws NotSupportedException. Ribbons calls into _factory
' on its first read, so Factory must be set before then or that read fails with a
' NullReferenceException. ThisRibbonCollection hands out the rbnCW ribbon from its base
' collection.
<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
Partial Friend NotInheritable Class Globals
    Private Shared _ThisRibbonCollection As ThisRibbonCollection
    Private Shared _ThisAddIn_CW As ThisAddIn_CW
    Private Shared _factory As Microsoft.Office.Tools.Word.ApplicationFactory

    ''' <summary>
    ''' Private so that no instance can be made; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    Friend Shared Property ThisAddIn_CW() As ThisAddIn_CW
        Get
            Return _ThisAddIn_CW
        End Get
        Set(value As ThisAddIn_CW)
            ' Assigning Nothing on the first set leaves the field empty, so a later set is still
            ' accepted.
            If _ThisAddIn_CW Is Nothing Then
                _ThisAddIn_CW = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Word.ApplicationFactory
        Get
            Return _factory
        End Get
        Set(value As Microsoft.Office.Tools.Word.ApplicationFactory)
            If _factory Is Nothing Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend ReadOnly Property rbnCW() As rbnCW
        Get
            Return Me.GetRibbon(Of rbnCW)()
        End Get
    End Property
End Class

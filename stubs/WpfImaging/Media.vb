' Stand-in for the WPF types of System.Windows.Media (PresentationCore) that the code calls:
' PixelFormat, PixelFormats.Gray8, Transform and ScaleTransform.
Namespace Global.System.Windows.Media

    ''' <summary>画素の形式（名前と1画素のビット数）。</summary>
    Public Structure PixelFormat
        Friend ReadOnly Name As String
        Public ReadOnly BitsPerPixel As Integer

        Friend Sub New(strName As String, intBits As Integer)
            Name = strName
            BitsPerPixel = intBits
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Structure

    Public NotInheritable Class PixelFormats
        Private Sub New()
        End Sub

        ''' <summary>8ビットのグレースケール（1画素1バイト）。</summary>
        Public Shared ReadOnly Property Gray8 As New PixelFormat("Gray8", 8)
    End Class

    Public MustInherit Class Transform
    End Class

    ''' <summary>縦横の拡大縮小。</summary>
    Public Class ScaleTransform
        Inherits Transform

        ''' <summary>
        ''' Read-only here, unlike WPF, where ScaleX and ScaleY can be set after construction.
        ''' </summary>
        Public ReadOnly Property ScaleX As Double
        Public ReadOnly Property ScaleY As Double

        Public Sub New(dblScaleX As Double, dblScaleY As Double)
            ScaleX = dblScaleX
            ScaleY = dblScaleY
        End Sub
    End Class

End Namespace

' Stand-in for the WPF types of System.Windows.Media.Imaging (PresentationCore) that the code calls,
' over System.Drawing: decoding the frames of an image file (each page of a multi-page TIFF),
' scaling a frame, building a Gray8 bitmap from bytes, and encoding a frame as BMP, PNG, GIF or JPEG.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports GdiPixelFormat = System.Drawing.Imaging.PixelFormat

Namespace Global.System.Windows.Media.Imaging

    Public Enum BitmapCreateOptions
        None = 0
        PreservePixelFormat = 1
    End Enum

    Public Enum BitmapCacheOption
        [Default] = 0
    End Enum

    ''' <summary>色の一覧。</summary>
    Public Class BitmapPalette
        Friend ReadOnly Colors As New List(Of Color)
    End Class

    Public NotInheritable Class BitmapPalettes
        Private Sub New()
        End Sub

        ''' <summary>黒から白までの256階調。</summary>
        Public Shared ReadOnly Property Gray256 As BitmapPalette
            Get
                Dim pal As New BitmapPalette
                For i As Integer = 0 To 255
                    pal.Colors.Add(Color.FromArgb(i, i, i))
                Next
                Return pal
            End Get
        End Property
    End Class

    ''' <summary>画像（中身は System.Drawing.Bitmap）。</summary>
    Public Class BitmapSource
        Friend m_bmp As Bitmap

        Friend Sub New(bmp As Bitmap)
            m_bmp = bmp
        End Sub

        ''' <summary>解像度を設定する（0 以下は不明として既定のまま）。</summary>
        Friend Shared Sub SetDpi(bmp As Bitmap, sglDpiX As Single, sglDpiY As Single)
            If sglDpiX > 0 AndAlso sglDpiY > 0 Then bmp.SetResolution(sglDpiX, sglDpiY)
        End Sub

        Public ReadOnly Property PixelWidth As Integer
            Get
                Return m_bmp.Width
            End Get
        End Property

        Public ReadOnly Property PixelHeight As Integer
            Get
                Return m_bmp.Height
            End Get
        End Property

        ''' <summary>
        ''' 画素の配列から画像を作る。Gray8 のみ（1画素1バイト、行の長さ intStride）。
        ''' 各画素はパレットの色（パレットが無ければ輝度そのもの）になる。
        ''' </summary>
        Public Shared Function Create(intPixelWidth As Integer, intPixelHeight As Integer, dblDpiX As Double, dblDpiY As Double,
                                      pf As PixelFormat, pal As BitmapPalette, aryPixels As Array, intStride As Integer) As BitmapSource
            ' Only Gray8 is accepted and any other format throws NotSupportedException, while
            ' WPF's BitmapSource.Create takes many pixel formats.
            If pf.Name <> PixelFormats.Gray8.Name Then Throw New NotSupportedException("PixelFormat " & pf.ToString())

            Dim bytPix() As Byte = CType(aryPixels, Byte())
            ' The gray pixels are stored as 24-bit RGB, so an encoder writes a colour image,
            ' unlike WPF, which keeps Gray8.
            Dim bmp As New Bitmap(intPixelWidth, intPixelHeight, GdiPixelFormat.Format24bppRgb)
            SetDpi(bmp, CSng(dblDpiX), CSng(dblDpiY))
            Dim bmd As BitmapData = bmp.LockBits(New Rectangle(0, 0, intPixelWidth, intPixelHeight), ImageLockMode.WriteOnly, GdiPixelFormat.Format24bppRgb)
            Dim bytOut(bmd.Stride * intPixelHeight - 1) As Byte
            For intY As Integer = 0 To intPixelHeight - 1
                For intX As Integer = 0 To intPixelWidth - 1
                    Dim bytV As Byte = bytPix(intY * intStride + intX)
                    Dim col As Color = Color.FromArgb(bytV, bytV, bytV)
                    If pal IsNot Nothing Then col = pal.Colors(bytV)
                    Dim intPos As Integer = intY * bmd.Stride + intX * 3
                    bytOut(intPos) = col.B
                    bytOut(intPos + 1) = col.G
                    bytOut(intPos + 2) = col.R
                Next
            Next
            Runtime.InteropServices.Marshal.Copy(bytOut, 0, bmd.Scan0, bytOut.Length)
            bmp.UnlockBits(bmd)
            Return New BitmapSource(bmp)
        End Function
    End Class

    ''' <summary>デコーダーの1フレーム、またはエンコーダーに渡す1フレーム。</summary>
    Public Class BitmapFrame
        Inherits BitmapSource

        Friend Sub New(bmp As Bitmap)
            MyBase.New(bmp)
        End Sub

        Public Overloads Shared Function Create(source As BitmapSource) As BitmapFrame
            Return New BitmapFrame(source.m_bmp)
        End Function
    End Class

    ''' <summary>変換（拡大縮小）した画像。</summary>
    Public Class TransformedBitmap
        Inherits BitmapSource

        Public Sub New(source As BitmapSource, newTransform As Transform)
            ' Any transform other than ScaleTransform throws InvalidCastException here, while
            ' WPF's TransformedBitmap also takes rotations by multiples of 90 degrees.
            MyBase.New(Scale(source.m_bmp, CType(newTransform, ScaleTransform)))
        End Sub

        Private Shared Function Scale(bmpOrg As Bitmap, st As ScaleTransform) As Bitmap
            Dim intW As Integer = Math.Max(1, CInt(Math.Round(bmpOrg.Width * st.ScaleX)))
            Dim intH As Integer = Math.Max(1, CInt(Math.Round(bmpOrg.Height * st.ScaleY)))
            Dim bmp As New Bitmap(intW, intH, GdiPixelFormat.Format32bppArgb)
            SetDpi(bmp, bmpOrg.HorizontalResolution, bmpOrg.VerticalResolution)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(bmpOrg, 0, 0, intW, intH)
            End Using
            Return bmp
        End Function
    End Class

    ''' <summary>
    ''' 画像ファイルのデコーダー。Create はストリームを読み切って全フレームを取り出す
    ''' （TIFF はページ、GIF はアニメーションのフレーム）。GIF・JPEG はそれぞれの派生型になる。
    ''' </summary>
    Public Class BitmapDecoder
        Private m_lstFrames As ReadOnlyCollection(Of BitmapFrame)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Frames As ReadOnlyCollection(Of BitmapFrame)
            Get
                Return m_lstFrames
            End Get
        End Property

        ''' <summary>
        ''' createOptions and cacheOption are ignored: every frame is decoded at once into a new
        ''' 32-bit ARGB Bitmap, so PreservePixelFormat does not keep the file's format as it would
        ''' in WPF.
        ''' </summary>
        Public Shared Function Create(bitmapStream As Stream, createOptions As BitmapCreateOptions, cacheOption As BitmapCacheOption) As BitmapDecoder
            Dim dec As BitmapDecoder
            Dim lstFrames As New List(Of BitmapFrame)

            Using img As Image = Image.FromStream(bitmapStream)
                ' Only GIF and JPEG get a derived decoder; TIFF, PNG, BMP and others come back as
                ' the base type, unlike WPF's format-specific decoders.
                If img.RawFormat.Equals(ImageFormat.Gif) Then
                    dec = New GifBitmapDecoder()
                ElseIf img.RawFormat.Equals(ImageFormat.Jpeg) Then
                    dec = New JpegBitmapDecoder()
                Else
                    dec = New BitmapDecoder()
                End If

                Dim fd As FrameDimension = FrameDimension.Page
                If img.RawFormat.Equals(ImageFormat.Gif) Then fd = FrameDimension.Time
                Dim intCount As Integer = 1
                If img.FrameDimensionsList.Contains(fd.Guid) Then intCount = img.GetFrameCount(fd)

                For i As Integer = 0 To intCount - 1
                    If intCount > 1 Then img.SelectActiveFrame(fd, i)
                    Dim bmp As New Bitmap(img)
                    BitmapSource.SetDpi(bmp, img.HorizontalResolution, img.VerticalResolution)
                    lstFrames.Add(New BitmapFrame(bmp))
                Next
            End Using

            dec.m_lstFrames = lstFrames.AsReadOnly()
            Return dec
        End Function
    End Class

    Public NotInheritable Class GifBitmapDecoder
        Inherits BitmapDecoder
        Friend Sub New()
        End Sub
    End Class

    Public NotInheritable Class JpegBitmapDecoder
        Inherits BitmapDecoder
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>エンコーダー。Save は最初のフレームを書き込む。</summary>
    Public MustInherit Class BitmapEncoder
        Public ReadOnly Property Frames As IList(Of BitmapFrame) = New List(Of BitmapFrame)

        Friend MustOverride ReadOnly Property Format As ImageFormat

        ''' <summary>
        ''' Frames after the first are dropped, so a GIF gets one frame where WPF's GifBitmapEncoder
        ''' writes them all.
        ''' </summary>
        Public Overridable Sub Save(stream As Stream)
            If Frames.Count = 0 Then Throw New InvalidOperationException("No frame to encode.")
            Frames(0).m_bmp.Save(stream, Format)
        End Sub
    End Class

    Public NotInheritable Class BmpBitmapEncoder
        Inherits BitmapEncoder
        Friend Overrides ReadOnly Property Format As ImageFormat = ImageFormat.Bmp
    End Class

    Public NotInheritable Class PngBitmapEncoder
        Inherits BitmapEncoder
        Friend Overrides ReadOnly Property Format As ImageFormat = ImageFormat.Png
    End Class

    Public NotInheritable Class GifBitmapEncoder
        Inherits BitmapEncoder
        Friend Overrides ReadOnly Property Format As ImageFormat = ImageFormat.Gif
    End Class

    ''' <summary>JPEG エンコーダー（QualityLevel 1～100、既定 75）。フレームの解像度を JFIF の密度（dpi）に書く。</summary>
    Public NotInheritable Class JpegBitmapEncoder
        Inherits BitmapEncoder

        ''' <summary>
        ''' Not range-checked here; WPF throws ArgumentOutOfRangeException outside 1 to 100.
        ''' </summary>
        Public Property QualityLevel As Integer = 75

        Friend Overrides ReadOnly Property Format As ImageFormat = ImageFormat.Jpeg

        Public Overrides Sub Save(stream As Stream)
            If Frames.Count = 0 Then Throw New InvalidOperationException("No frame to encode.")
            Dim ici As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
            Using eps As New EncoderParameters(1)
                eps.Param(0) = New EncoderParameter(Encoder.Quality, CLng(QualityLevel))
                Using ms As New MemoryStream()
                    Dim bmp As Bitmap = Frames(0).m_bmp
                    bmp.Save(ms, ici, eps)
                    Dim byt() As Byte = ms.ToArray()
                    ' libgdiplus は密度を縦横比（単位 0、1:1）で書くので、APP0 の JFIF に dpi を入れる
                    If byt.Length > 18 AndAlso Text.Encoding.ASCII.GetString(byt, 6, 5) = "JFIF" & ChrW(0) AndAlso bmp.HorizontalResolution > 0 Then
                        byt(13) = 1
                        byt(14) = CByte(CInt(bmp.HorizontalResolution) >> 8) : byt(15) = CByte(CInt(bmp.HorizontalResolution) And &HFF)
                        byt(16) = CByte(CInt(bmp.VerticalResolution) >> 8) : byt(17) = CByte(CInt(bmp.VerticalResolution) And &HFF)
                    End If
                    stream.Write(byt, 0, byt.Length)
                End Using
            End Using
        End Sub
    End Class

End Namespace

' Holds one image together with its display settings and up to three temporary files: the source
' image, a 24-bit PNG rendering for display, and a converted grayscale or 1-bit copy.
' SetImageFormat builds the other two files from the source. When the format type is Auto, it
' first chooses Binary or GrayScale, and it records the size and resolution. The TempFile setter
' runs SetImageFormat only when m_blnConvImageFormat is set, while SetImageTemp installs a
' ready-made set of files as they are. ImageSize reads the size lazily from the source file and
' caches it until the source is replaced, and Dispose releases all three files.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Partial Public Class clsPatStory_DocCommon_CW
    Partial Public Class ImageInfo
        Implements IDisposable

        Public Const SHOW_RATIO_DEFAULT As Integer = 0
        ''' <summary>
        ''' Threshold expressed as a percentage; GetImageStream divides CutOff by 100, so 70 reaches
        ''' the 1-bit conversion as 0.7.
        ''' </summary>
        Public Const DEFAULT_LUMINANCE_CUT_OFF As Integer = 70

        Private m_imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE
        Private m_strText As String
        Private m_angDisplay As clsPatStory_Common_CW_BL.IMAGE_ANGLE
        Private m_angDoc As clsPatStory_Common_CW_BL.IMAGE_ANGLE
        Private m_lstFigureSignAreas As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
        Private m_blnAllowCheckSign As Boolean
        ''' <summary>
        ''' Source image; ExistImage, ImageSize and SetImageFormat all read from this file.
        ''' </summary>
        Private m_tmpOrgFile As clsUtil_CW.TempFile
        ''' <summary>
        ''' PNG rendering rebuilt by each successful SetImageFormat call.
        ''' </summary>
        Private m_tmpDispFile As clsUtil_CW.TempFile
        ''' <summary>
        ''' Converted image; SetImageFormat writes it only when the format type is not Original.
        ''' </summary>
        Private m_tmpCurImg As clsUtil_CW.TempFile
        Private m_intShowRatio As Integer
        Private m_pos As Point
        ''' <summary>
        ''' Cached pixel size; Size.Empty means it has not been read yet.
        ''' </summary>
        Private m_sizImage As Size
        Private m_lstTextColor As List(Of clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR)
        Private m_fmtType As IMAGE_FORMAT_TYPE
        Private m_intCutOff As Integer
        Private m_blnDisposed As Boolean
        ''' <summary>
        ''' When True, assigning TempFile immediately rebuilds the display and converted files.
        ''' </summary>
        Private m_blnConvImageFormat As Boolean

        ''' <summary>
        ''' Temporary files are released only on an explicit dispose, and the flag makes later calls
        ''' do nothing; the fields keep their references afterwards.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not m_blnDisposed Then
                If disposing Then
                    DisposeTempFile(m_tmpOrgFile)
                    DisposeTempFile(m_tmpDispFile)
                    DisposeTempFile(m_tmpCurImg)
                End If
            End If
            m_blnDisposed = True
        End Sub


        Public Property ImageType() As clsPatStory_Common_CW_BL.IMAGE_TYPE
            Get
                Return m_imgType
            End Get
            Set(ByVal Value As clsPatStory_Common_CW_BL.IMAGE_TYPE)
                m_imgType = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_strText
            End Get
            Set(ByVal Value As String)
                m_strText = Value
            End Set
        End Property

        Public ReadOnly Property FigureSignAreaList() As List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
            Get
                Return m_lstFigureSignAreas
            End Get
        End Property

        Public Property FormatType() As IMAGE_FORMAT_TYPE
            Get
                Return m_fmtType
            End Get
            Set(ByVal Value As IMAGE_FORMAT_TYPE)
                m_fmtType = Value
            End Set
        End Property

        Public Property CutOff() As Integer
            Get
                Return m_intCutOff
            End Get
            Set(ByVal Value As Integer)
                m_intCutOff = Value
            End Set
        End Property

        Public Property DisplayAngle() As clsPatStory_Common_CW_BL.IMAGE_ANGLE
            Get
                Return m_angDisplay
            End Get
            Set(ByVal Value As clsPatStory_Common_CW_BL.IMAGE_ANGLE)
                m_angDisplay = Value
            End Set
        End Property
        Public Property DocumentAngle() As clsPatStory_Common_CW_BL.IMAGE_ANGLE
            Get
                Return m_angDoc
            End Get
            Set(ByVal Value As clsPatStory_Common_CW_BL.IMAGE_ANGLE)
                m_angDoc = Value
            End Set
        End Property
        Public Property AllowCheckSign() As Boolean
            Get
                Return m_blnAllowCheckSign
            End Get
            Set(ByVal Value As Boolean)
                m_blnAllowCheckSign = Value
            End Set
        End Property

        Public ReadOnly Property ExistImage() As Boolean
            Get
                ' False both when no temp file is assigned and when its file no longer exists.
                If m_tmpOrgFile Is Nothing OrElse Not m_tmpOrgFile.ExistTempFile() Then Return False
                Return True
            End Get
        End Property

        Public ReadOnly Property ImageSize() As Size
            Get
                ' Opens the source bitmap only on the first read after a reset, and only if the
                ' file exists; otherwise Size.Empty is returned and the next read tries again.
                If m_sizImage = Size.Empty AndAlso ExistImage Then
                    Using bmp As New Bitmap(m_tmpOrgFile.FileName)
                        m_sizImage = bmp.Size
                    End Using
                End If
                Return m_sizImage
            End Get

        End Property

        Public Property TempFile As clsUtil_CW.TempFile
            Get
                Return m_tmpOrgFile
            End Get
            Set(value As clsUtil_CW.TempFile)
                m_tmpOrgFile = value
                ' Clearing the cache makes the next ImageSize read reload the size from the new
                ' file.
                m_sizImage = Size.Empty
                If m_blnConvImageFormat Then
                    SetImageFormat()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Takes the three files and the size as given, with no conversion; a non-empty sizImage is
        ''' returned by ImageSize without reopening the file.
        ''' </summary>
        Friend Sub SetImageTemp(tmpOrgFile As clsUtil_CW.TempFile,
                               tmpDispFile As clsUtil_CW.TempFile,
                               tmpCurImg As clsUtil_CW.TempFile,
                               sizImage As Size)
            m_tmpOrgFile = tmpOrgFile
            m_tmpDispFile = tmpDispFile
            m_tmpCurImg = tmpCurImg
            m_sizImage = sizImage
        End Sub

        ''' <summary>
        ''' Rebuilds the display file, and for non-Original formats the converted file, from the
        ''' current source image.
        ''' </summary>
        Public Sub SetImageFormat()

            ' With no source, the derived file references and the size are dropped, so nothing is
            ' left to display.
            If m_tmpOrgFile Is Nothing Then
                m_tmpDispFile = Nothing
                m_tmpCurImg = Nothing
                m_sizImage = Size.Empty
                Return
            End If
            Try
                Using bmp As New Bitmap(m_tmpOrgFile.FileName)
                    ' The previous display file is released before its replacement is created.
                    DisposeTempFile(m_tmpDispFile)
                    m_tmpDispFile = New clsUtil_CW.TempFile("", False)
                    m_resolutionX = bmp.HorizontalResolution
                    m_resolutionY = bmp.VerticalResolution

                    ' Auto is resolved only once: after this, the format type stays Binary or
                    ' GrayScale, so later calls do not re-detect it.
                    If m_fmtType = IMAGE_FORMAT_TYPE.Auto Then
                        If clsPatStory_Common_CW_BL.IsBlackWhite(bmp) Then
                            m_fmtType = IMAGE_FORMAT_TYPE.Binary
                        Else
                            m_fmtType = IMAGE_FORMAT_TYPE.GrayScale
                        End If
                    End If

                    ' The display copy is always 24bpp RGB at the source resolution, whatever the
                    ' source's pixel format.
                    Using bmpDisp As New Bitmap(bmp.Width, bmp.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                        bmpDisp.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
                        m_sizImage = bmpDisp.Size
                        Using g As Graphics = Graphics.FromImage(bmpDisp)
                            ' A white background means transparent source areas come out white in
                            ' the display file.
                            g.Clear(Color.White)
                            If m_fmtType = IMAGE_FORMAT_TYPE.Original Then
                                g.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
                            Else
                                ' The converted stream is saved as its own temp file and also
                                ' decoded here to draw the display copy; the stream stays open
                                ' until drawing ends because a GDI+ bitmap built from a stream
                                ' needs it.
                                Using ms As MemoryStream = GetImageStream(bmp)
                                    DisposeTempFile(m_tmpCurImg)
                                    m_tmpCurImg = clsPatStory_Common_CW_BL.SaveTempImage(ms)
                                    Using bmpMS As New Bitmap(ms)
                                        g.DrawImage(bmpMS, 0, 0, bmp.Width, bmp.Height)
                                    End Using
                                End Using
                            End If
                        End Using
                        ' The display file is PNG for every format type.
                        bmpDisp.Save(m_tmpDispFile.FileName, ImageFormat.Png)
                    End Using
                End Using

            Catch ex As Exception
                ' Any failure discards all three files, including the source, so ExistImage reads
                ' False afterwards.
                DisposeTempFile(m_tmpOrgFile)
                DisposeTempFile(m_tmpDispFile)
                DisposeTempFile(m_tmpCurImg)
                m_tmpOrgFile = Nothing
                m_tmpDispFile = Nothing
                m_tmpCurImg = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' GrayScale uses the default gray level at the bitmap's resolution; every other type is
        ''' converted to 1 bit, so Binary with CutOff 70 passes 0.7 (VB "/" yields a Double).
        ''' </summary>
        Private Function GetImageStream(bmp As Bitmap) As MemoryStream
            Dim msImg As MemoryStream = Nothing
            If m_fmtType = IMAGE_FORMAT_TYPE.GrayScale Then
                msImg = clsPatStory_Common_CW_BL.ConvImageToGrayScale(bmp, clsPatStory_Common_CW_BL.IMAGE_DEFAULT_LEVEL_GRAYSCALE, CInt(bmp.HorizontalResolution), CInt(bmp.VerticalResolution))
            Else
                msImg = clsPatStory_Common_CW_BL.ConvImageTo1bbpIndexed(bmp, m_intCutOff / 100)
            End If
            Return msImg
        End Function

        Public Property ShowRatio() As Integer
            Get
                Return m_intShowRatio
            End Get
            Set(ByVal Value As Integer)
                m_intShowRatio = Value
            End Set
        End Property

        Public Property Position() As Point

            Get
                Return m_pos
            End Get
            Set(ByVal Value As Point)
                m_pos = Value
            End Set
        End Property
        Public ReadOnly Property TextColorList() As List(Of clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR)

            Get
                Return m_lstTextColor
            End Get
        End Property
    End Class

End Class

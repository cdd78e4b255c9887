' Image and text helpers for a shared class: pulling the picture out of RTF into a grayscale JPEG
' temp file, flattening transparency onto white and trimming margins, shrinking to size limits,
' converting to 8-bit gray or 1-bit output, splitting multi-frame image files into temp files,
' recolouring highlight rectangles, and quarter-turn rotation. IsWithIn400dpi and GetShrinkSize
' share the IMAGE_MAX_WIDTH and IMAGE_MAX_HEIGHT limits, and ShrinkImage and GetTempImageFileList
' both size their output through GetShrinkSize. GetLuminance is the single brightness formula
' behind the grayscale, 1-bit and fore-colour choices. ConvRtfToTempImage chains its steps in a
' fixed order: extract hex, write a temp file, rescale, redraw onto white, convert to grayscale,
' then save.
Imports PatStoryCW.clsPatStory_Common_CW_BL.HilightTextColor
Imports PatStoryCW.clsUtil_CW

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' Tests a pixel size against the width and height limits; a side exactly at its limit still
    ''' passes. With blnIgnoreDirection the shorter side is checked against the width limit and the
    ''' longer against the height limit, so 3000x2000 is tested as 2000 wide and 3000 high and
    ''' orientation does not matter.
    ''' </summary>
    Public Shared Function IsWithIn400dpi(ByVal siz As Size, _
                                     Optional ByVal blnIgnoreDirection As Boolean = False) As Boolean

        Dim intWidth As Integer = siz.Width
        Dim intHeight As Integer = siz.Height
        Dim intW As Integer
        Dim intH As Integer
        If blnIgnoreDirection Then
            intW = Math.Min(intWidth, intHeight)
            intH = Math.Max(intWidth, intHeight)
        Else
            intW = intWidth
            intH = intHeight
        End If

        If intW > IMAGE_MAX_WIDTH OrElse intH > IMAGE_MAX_HEIGHT Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing on any failure: no \pict group, a missing or unparsable goal size, no
    ''' trailing hex run, or any exception. Only the first \pict group, including any nested
    ''' groups, is used.
    ''' </summary>
    Public Shared Function ConvRtfToTempImage(ByVal strRtf As String) As clsUtil_CW.TempFile
        Dim strNowImage As String = ""
        Dim imgBinary As Image = Nothing
        Try
            'ファイルフォーマットは https://msdn.microsoft.com/en-us/library/aa140281%28v=office.10%29.aspx#office2000rtfref_imagedata を参照

            'image 部分
            Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match("" & strRtf, "\{\\pict((?>[^{}]+|\{(?<d>)|\}(?<-d>))*(?(d)(?!)))\}", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim strHex As String
            If m.Success Then
                strHex = "" & m.Groups(1).Value
            Else
                Return Nothing
            End If

            '幅
            m = System.Text.RegularExpressions.Regex.Match("" & strHex, "\\picwgoal(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim strW As String
            Dim intW As Integer
            If m.Success Then
                strW = "" & m.Groups(1).Value
                If Integer.TryParse(strW, intW) = False Then Return Nothing
            Else
                Return Nothing
            End If

            '高さ
            m = System.Text.RegularExpressions.Regex.Match("" & strHex, "\\pichgoal(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim strH As String
            Dim intH As Integer
            If m.Success Then
                strH = "" & m.Groups(1).Value
                If Integer.TryParse(strH, intH) = False Then Return Nothing
            Else
                Return Nothing
            End If

            'HEX
            strHex = System.Text.RegularExpressions.Regex.Replace("" & strHex, "[\n\r\t]", "")
            ' Only a single trailing whitespace character is removed, so the hex digits must sit
            ' directly before the group's closing brace.
            strHex = System.Text.RegularExpressions.Regex.Replace("" & strHex, "\s$", "")


            'データ本体
            m = System.Text.RegularExpressions.Regex.Match("" & strHex, "[0-9A-Fa-f]+$")
            Dim strData As String
            Dim strD As String
            Dim bytS() As Byte
            Dim lngSize As Integer
            Dim lngI As Integer
            If m.Success Then
                strData = m.Value
                lngSize = Len(strData) / 2
                bytS = New Byte(0 To lngSize - 1) {}
                For lngI = 0 To lngSize - 1
                    strD = Mid(strData, (lngI * 2) + 1, 2)
                    bytS(lngI) = Convert.ToByte(strD, 16)
                Next
            Else
                Return Nothing
            End If

            '一時ファイル保存
            strNowImage = System.IO.Path.GetTempFileName()
            Using ms As New System.IO.FileStream(strNowImage, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                ms.Write(bytS, 0, bytS.Length)
            End Using

            'Bitmap再生成
            imgBinary = Image.FromFile(strNowImage)
            ' Twips to pixels at 96 dpi: 1440 twips per inch divided by 96 is 15, so a \picwgoal
            ' of 1500 gives a width of 100 pixels. Math.Floor returns Double, which is narrowed to
            ' Integer here.
            Dim bmpBefore As New Bitmap(imgBinary, _
                                               Math.Floor(intW * (1 / 15)), _
                                               Math.Floor(intH * (1 / 15)))

            '黒ふちが取れないので、１ドット左上にずらす
            Dim intRight As Integer = bmpBefore.Width - 1
            For lngI = 0 To bmpBefore.Height - 1
                If bmpBefore.GetPixel(bmpBefore.Width - 1, lngI) <> Color.FromArgb(0, 0, 0, 0) Then
                    intRight = intRight + 1
                    Exit For
                End If
            Next
            Dim intBottom As Integer = bmpBefore.Height - 1
            For lngI = 0 To bmpBefore.Width - 1
                If bmpBefore.GetPixel(lngI, bmpBefore.Height - 1) <> Color.FromArgb(0, 0, 0, 0) Then
                    intBottom = intBottom + 1
                    Exit For
                End If
            Next
            ' The 24bpp white canvas removes transparency. DrawImage with a width and height
            ' scales the whole source into intRight by intBottom rather than cropping it.
            Dim bmpTrim As New Bitmap(intRight, intBottom, Imaging.PixelFormat.Format24bppRgb)


            Dim g As Graphics = Graphics.FromImage(bmpTrim)
            'Fill background with white.
            g.Clear(System.Drawing.Color.White)
            'If needed, the rectangle could be enlarged
            'by specifying smaller values for X and Y.
            g.DrawImage(bmpBefore, 0, 0, intRight, intBottom)
            g.Dispose()

            'メモリ開放
            bmpBefore.Dispose()
            imgBinary.Dispose()

            ' Grayscale is encoded at 96 dpi in both directions, matching the twips-to-pixel
            ' factor used above.
            Dim msGrayScaleed As System.IO.MemoryStream = ConvImageToGrayScale(bmpTrim, _
                                    IMAGE_DEFAULT_LEVEL_GRAYSCALE, 96, 96)

            'メモリ開放
            bmpTrim.Dispose()

            Return SaveTempImage(msGrayScaleed)


        Catch ex As Exception
            Return Nothing
        Finally
            If imgBinary IsNot Nothing Then imgBinary.Dispose()
            If strNowImage <> "" AndAlso System.IO.File.Exists(strNowImage) Then
                Try
                    ' A failed delete is ignored so cleanup cannot replace the result that was
                    ' already returned.
                    System.IO.File.Delete(strNowImage)
                Catch
                End Try
            End If
        End Try

    End Function
    ''' <summary>
    ''' Returns a new bitmap that the caller owns; bmpBase is only read. Drawing with an explicit
    ''' width and height keeps the pixel size unchanged whatever the source dpi.
    ''' </summary>
    Public Shared Function ConvTransparentToWhite(ByVal bmpBase As Bitmap, _
                                            Optional ByVal blnTrimImageMargin As Boolean = True) As Bitmap
        Dim intW As Integer = bmpBase.Width
        Dim intH As Integer = bmpBase.Height
        Using bmpA As New Bitmap(intW, intH, Imaging.PixelFormat.Format24bppRgb)
            ' libgdiplus (Mono) reads 0 dpi where GDI+ reads 96 (a BMP, a JPEG without dpi), and SetResolution(0, 0) throws.
            bmpA.SetResolution(If(bmpBase.HorizontalResolution > 0, bmpBase.HorizontalResolution, 96), If(bmpBase.VerticalResolution > 0, bmpBase.VerticalResolution, 96))

            'Convert transparent to white.
            'Note: bmpBase != bmpA
            Using g As Graphics = Graphics.FromImage(bmpA)
                'Fill background with white.
                g.Clear(System.Drawing.Color.White)
                'If needed, the rectangle could be enlarged
                'by specifying smaller values for X and Y.
                g.DrawImage(bmpBase, 0, 0, intW, intH)
            End Using
            ' Both branches return a new bitmap, either a cropped copy or a full Clone, because
            ' bmpA is disposed when the Using block ends.
            If blnTrimImageMargin Then
                Return TrimImageMargin(bmpA)
            Else
                Return bmpA.Clone()
            End If
        End Using
    End Function
    ''' <summary>
    ''' Finds the bounding box of non-background pixels, adds a 20-pixel border clamped to the image
    ''' edges, and returns that region as a new 24bpp bitmap. If no pixel passes ExistColorData, the
    ''' four bounds keep their defaults and the whole image is returned.
    ''' </summary>
    Public Shared Function TrimImageMargin(ByVal bmpBase As Bitmap) As Bitmap
        Dim intW As Integer = bmpBase.Width
        Dim intH As Integer = bmpBase.Height

        Using bmpA As New Bitmap(intW, intH, Imaging.PixelFormat.Format24bppRgb)
            bmpA.SetResolution(bmpBase.HorizontalResolution, bmpBase.VerticalResolution)

            'Convert transparent to white.
            'Note: bmpBase != bmpA
            Using g As Graphics = Graphics.FromImage(bmpA)
                'Fill background with white.
                g.Clear(System.Drawing.Color.White)
                ' Redrawing onto a white 24bpp canvas fixes the 3-bytes-per-pixel layout that the
                ' index arithmetic below depends on, and turns transparency into white.
                g.DrawImage(bmpBase, 0, 0, intW, intH)
            End Using

            ' The defaults span the full image: rows 0 to Height-1 and columns 0 to Width-1. A
            ' bound keeps its default when its search is skipped.
            Dim intJyoX As Integer = 0
            Dim intHaX As Integer = bmpA.Height - 1
            Dim intHidaY As Integer = 0
            Dim intMigiY As Integer = bmpA.Width - 1

            'ピクセルデータ取得
            Dim rect As New Rectangle(0, 0, intW, intH)
            Dim bmd As System.Drawing.Imaging.BitmapData = bmpA.LockBits(rect, Imaging.ImageLockMode.[ReadOnly], Imaging.PixelFormat.Format24bppRgb)
            Dim ptrPix As System.IntPtr = bmd.Scan0
            Dim intStride As Integer = bmd.Stride
            Dim lngSize As Integer = intStride * intH
            ' The pixels are copied into a managed array and the lock is released at once, so the
            ' scans read only the copy. Rows are stride bytes apart because each row may be
            ' padded.
            Dim bytPix(0 To lngSize - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(ptrPix, bytPix, 0, lngSize)
            bmpA.UnlockBits(bmd)

            Dim blnFound As Boolean = False
            Dim intPos As Integer

            '上座標
            For intY As Integer = 0 To bmpA.Height - 1
                For intX As Integer = 0 To bmpA.Width - 1
                    intPos = intY * intStride + intX * 3
                    ' Bytes are passed in memory order, which for 24bpp is blue, green, red, with
                    ' 0.95 as the threshold argument.
                    If ExistColorData(bytPix(intPos), bytPix(intPos + 1), bytPix(intPos + 2), 0.95) Then
                        intJyoX = intY
                        blnFound = True
                        Exit For
                    End If
                Next intX
                If blnFound Then Exit For
            Next intY
            ' Each later search runs only when the one before found a pixel. Left and right search
            ' only the rows between top and bottom.
            If blnFound Then
                blnFound = False
                '下座標
                For intY As Integer = bmpA.Height - 1 To 0 Step -1
                    For intX As Integer = 0 To bmpA.Width - 1
                        intPos = intY * intStride + intX * 3
                        If ExistColorData(bytPix(intPos), bytPix(intPos + 1), bytPix(intPos + 2), 0.95) Then
                            intHaX = intY
                            blnFound = True
                            Exit For
                        End If
                    Next intX
                    If blnFound Then Exit For
                Next intY
                If blnFound Then
                    blnFound = False
                    '左座標
                    For intX As Integer = 0 To bmpA.Width - 1
                        ' Only rows from intJyoX up to and including intHaX are searched.
                        ' When both are the same row, only that row is searched.
                        For intY As Integer = intJyoX To intHaX
                            intPos = intY * intStride + intX * 3
                            If ExistColorData(bytPix(intPos), bytPix(intPos + 1), bytPix(intPos + 2), 0.95) Then
                                intHidaY = intX
                                blnFound = True
                                Exit For
                            End If
                        Next intY
                        If blnFound Then Exit For
                    Next intX
                    If blnFound Then
                        blnFound = False
                        '右座標
                        For intX As Integer = bmpA.Width - 1 To 0 Step -1
                            For intY As Integer = intJyoX To intHaX
                                intPos = intY * intStride + intX * 3
                                If ExistColorData(bytPix(intPos), bytPix(intPos + 1), bytPix(intPos + 2), 0.95) Then
                                    intMigiY = intX
                                    blnFound = True
                                    Exit For
                                End If
                            Next intY
                            If blnFound Then Exit For
                        Next intX
                    End If
                End If
            End If

            ' The found box is widened by 20 pixels on each side and clamped. For a 1000x800 image
            ' with content in rows 100..300 and columns 50..900, the box becomes X=30, Y=80, width
            ' 891, height 241.
            intJyoX -= 20 : If intJyoX < 0 Then intJyoX = 0
            intHidaY -= 20 : If intHidaY < 0 Then intHidaY = 0
            intHaX += 20 : If intHaX >= bmpA.Height Then intHaX = bmpA.Height - 1
            intMigiY += 20 : If intMigiY >= bmpA.Width Then intMigiY = bmpA.Width - 1

            rect = New Rectangle(intHidaY, intJyoX, intMigiY - intHidaY + 1, intHaX - intJyoX + 1)

            Return bmpA.Clone(rect, Imaging.PixelFormat.Format24bppRgb)
        End Using

    End Function
    ''' <summary>
    ''' Always returns a new 24bpp bitmap, even when no shrinking is needed; the caller owns it. A
    ''' zero maximum is resolved by GetShrinkSize.
    ''' </summary>
    Public Shared Function ShrinkImage(ByVal bmpBase As Bitmap, _
                                       Optional ByVal intMaxWidth As Integer = 0, _
                                       Optional ByVal intMaxHeight As Integer = 0 _
                                       ) As Bitmap


        Dim sizA As Size = GetShrinkSize(bmpBase.Size, intMaxWidth, intMaxHeight)
        Dim intW As Integer = sizA.Width
        Dim intH As Integer = sizA.Height

        Dim bmpNew As New Bitmap(intW, intH, Imaging.PixelFormat.Format24bppRgb)
        bmpNew.SetResolution(bmpBase.HorizontalResolution, bmpBase.VerticalResolution)

        Using g As Graphics = Graphics.FromImage(bmpNew)
            ' The white fill shows through any transparent source pixels, because the target has
            ' no alpha channel.
            g.Clear(Color.White)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(bmpBase, 0, 0, intW, intH)
        End Using


        Return bmpNew
    End Function
    ''' <summary>
    ''' Decodes every frame of the file and writes each one, shrunk when it exceeds GetShrinkSize's
    ''' limits, to its own TempFile. A missing file or an empty path gives an empty list, and an
    ''' undecodable file throws from BitmapDecoder.Create.
    ''' </summary>
    Public Shared Function GetTempImageFileList(ByVal strFile As String) As List(Of TempFile)
        Dim lstRet As New List(Of TempFile)
        If strFile = "" OrElse System.IO.File.Exists(strFile) = False Then Return lstRet

        '戻り値：ファイルのリスト

        Using st As New System.IO.FileStream(strFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)

            'Imageファイルのままであれば、デコードエンコード
            Dim dec As System.Windows.Media.Imaging.BitmapDecoder = System.Windows.Media.Imaging.BitmapDecoder.Create(st, System.Windows.Media.Imaging.BitmapCreateOptions.PreservePixelFormat, System.Windows.Media.Imaging.BitmapCacheOption.Default)
            Dim intCount As Integer = dec.Frames.Count
            For intNow As Integer = 0 To intCount - 1
                Dim objTF As New TempFile("", False)
                Dim bmfOrg As System.Windows.Media.Imaging.BitmapFrame = dec.Frames(intNow)
                Dim bmfShrink As System.Windows.Media.Imaging.BitmapFrame = bmfOrg
                'バイト配列作成
                Dim sizOrg As New Size(bmfOrg.PixelWidth, bmfOrg.PixelHeight)
                Dim sizShrinked As Size = GetShrinkSize(sizOrg)
                ' The scale factors are the ratios of the shrunk size to the original, so
                ' 4000x3000 shrunk to 2000x1500 scales by 0.5 on both axes.
                If sizShrinked <> sizOrg Then
                    Dim strans As New System.Windows.Media.Imaging.TransformedBitmap(bmfOrg, New System.Windows.Media.ScaleTransform(sizShrinked.Width / sizOrg.Width, sizShrinked.Height / sizOrg.Height))
                    bmfShrink = System.Windows.Media.Imaging.BitmapFrame.Create(strans)
                End If
                '出力用エンコーダー選択
                Dim encode As System.Windows.Media.Imaging.BitmapEncoder

                ' GIF input is written as GIF and JPEG as JPEG; every other decoder type, such as
                ' TIFF or BMP, is written as PNG. A new encoder per frame keeps each file to a
                ' single frame.
                If TypeOf dec Is System.Windows.Media.Imaging.GifBitmapDecoder Then
                    encode = New System.Windows.Media.Imaging.GifBitmapEncoder()
                ElseIf TypeOf dec Is System.Windows.Media.Imaging.JpegBitmapDecoder Then
                    encode = New System.Windows.Media.Imaging.JpegBitmapEncoder()
                Else
                    encode = New System.Windows.Media.Imaging.PngBitmapEncoder()
                End If
                encode.Frames.Add(bmfShrink)
                Using stImg As New System.IO.FileStream(objTF.FileName, System.IO.FileMode.Create)
                    encode.Save(stImg)
                End Using
                lstRet.Add(objTF)
            Next

        End Using

        Return lstRet
    End Function
    ''' <summary>
    ''' Returns a size that fits the limits, keeping the aspect ratio. When both maximums are 0, the
    ''' limits follow orientation: portrait uses IMAGE_MAX_WIDTH by IMAGE_MAX_HEIGHT, while
    ''' landscape or square swaps them. When only one maximum is 0, it takes its own constant with
    ''' no swap. A size already within the limits is returned unchanged.
    ''' </summary>
    Public Shared Function GetShrinkSize(ByVal sizBase As Size, _
                                         Optional ByVal intMaxWidth As Integer = 0, _
                                         Optional ByVal intMaxHeight As Integer = 0) As Size
        Dim dblRate As Double
        Dim dblRateW As Double = 1
        Dim dblRateH As Double = 1
        Dim intNewH As Integer
        Dim intMaxH As Integer = IMAGE_MAX_HEIGHT
        Dim intMaxW As Integer = IMAGE_MAX_WIDTH

        If intMaxWidth = 0 AndAlso intMaxHeight = 0 Then
            '縦長・横長で上限を入れ替え
            If sizBase.Height > sizBase.Width Then
                intMaxWidth = intMaxW
                intMaxHeight = intMaxH
            Else
                intMaxWidth = intMaxH
                intMaxHeight = intMaxW
            End If
        ElseIf intMaxWidth = 0 Then
            intMaxWidth = IMAGE_MAX_WIDTH
        ElseIf intMaxHeight = 0 Then
            intMaxHeight = IMAGE_MAX_HEIGHT
        End If

        ' A ratio stays 1 unless that side exceeds its limit, and the smaller ratio wins. For
        ' 3000x2000 with maximums 1200 and 1000, the ratios are 0.4 and 0.5, so the rate is 0.4
        ' and the result is 1200x800.
        If sizBase.Width > intMaxWidth Then dblRateW = intMaxWidth / sizBase.Width
        If sizBase.Height > intMaxHeight Then dblRateH = intMaxHeight / sizBase.Height

        If dblRateW < dblRateH Then
            dblRate = dblRateW
        Else
            dblRate = dblRateH
        End If

        If dblRate < 1 Then
            ' Ceiling rounds up, so 333 times 0.4995 gives 167. Min caps the result at the limit
            ' when floating-point error would push ceiling one pixel past it.
            Dim intNewW As Integer = CInt(Math.Min(intMaxWidth, Math.Ceiling(sizBase.Width * dblRate)))
            intNewH = CInt(Math.Min(intMaxHeight, Math.Ceiling(sizBase.Height * dblRate)))
            Dim sizNew As New Size(intNewW, intNewH)
            Return sizNew
        Else
            Return sizBase
        End If
    End Function
    ''' <summary>
    ''' Produces a JPEG-encoded 8-bit grayscale stream at the given dpi. The quality is clamped to
    ''' between 1 and IMAGE_DEFAULT_LEVEL_MAX. After Save, the returned stream's position is at its
    ''' end.
    ''' </summary>
    Public Shared Function ConvImageToGrayScale(ByVal bmp As Bitmap, _
                                                Optional ByVal intQualityLevel As Integer = IMAGE_DEFAULT_LEVEL_GRAYSCALE, _
                                                Optional ByVal intDpiX As Integer = 96, _
                                                Optional ByVal intDpiY As Integer = 96) As System.IO.MemoryStream
        Dim bmd As System.Drawing.Imaging.BitmapData
        Dim pal As System.Windows.Media.Imaging.BitmapPalette
        Dim bms As System.Windows.Media.Imaging.BitmapSource
        Dim bytGray() As Byte
        Dim bytPix() As Byte
        Dim enc As System.Windows.Media.Imaging.JpegBitmapEncoder
        Dim intX As Integer
        Dim intPos As Integer = 0
        Dim intY As Integer
        Dim intStride As Integer
        Dim ms As New System.IO.MemoryStream()

        If intQualityLevel < 1 Then
            intQualityLevel = 1
        ElseIf intQualityLevel > IMAGE_DEFAULT_LEVEL_MAX Then
            intQualityLevel = IMAGE_DEFAULT_LEVEL_MAX
        End If

        Dim ptrPix As System.IntPtr
        ' Copying into a new Bitmap lets LockBits request 24bpp whatever the source's format, and
        ' leaves the source bitmap unlocked.
        Using bmpCopy As New Bitmap(bmp)
            bytGray = New Byte(bmpCopy.Height * bmpCopy.Width - 1) {}
            bmd = bmpCopy.LockBits(New Rectangle(0, 0, bmpCopy.Width, bmpCopy.Height), Imaging.ImageLockMode.[ReadOnly], Imaging.PixelFormat.Format24bppRgb)
            intStride = bmd.Stride
            ptrPix = bmd.Scan0
            bytPix = New Byte(intStride * bmpCopy.Height - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrPix, bytPix, 0, intStride * bmpCopy.Height)
            bmpCopy.UnlockBits(bmd)
        End Using

        '輝度に変換
        For intY = 0 To bmp.Height - 1
            For intX = 0 To bmp.Width - 1
                intPos = intY * intStride + intX * 3
                ' The source rows use the padded stride, while the gray buffer is packed at
                ' exactly Width bytes per row, which is the stride passed to BitmapSource.Create.
                bytGray(intX + intY * bmp.Width) = CByte(GetLuminance(bytPix(intPos + 2), bytPix(intPos + 1), bytPix(intPos)))
                intPos = intPos + 3
            Next
        Next

        pal = System.Windows.Media.Imaging.BitmapPalettes.Gray256
        bms = System.Windows.Media.Imaging.BitmapSource.Create(bmp.Width, bmp.Height, intDpiX, intDpiY, System.Windows.Media.PixelFormats.Gray8, pal, bytGray, bmp.Width)
        enc = New System.Windows.Media.Imaging.JpegBitmapEncoder()
        enc.QualityLevel = intQualityLevel
        enc.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(bms))
        enc.Save(ms)
        Return ms
    End Function
    ''' <summary>
    ''' Thresholds each pixel into a 1bpp image saved as PNG to the returned stream. A pixel becomes
    ''' palette index 1 when its luminance is at least 255 times dblLuminanceCutOff, and index 0
    ''' otherwise. With a cutoff of 0.5 the threshold is 127.5, so luminance 128 sets the bit.
    ''' </summary>
    Public Shared Function ConvImageTo1bbpIndexed(ByVal bmp As Bitmap, _
                                                  ByVal dblLuminanceCutOff As Double) As System.IO.MemoryStream
        Dim bmdOup As System.Drawing.Imaging.BitmapData
        Dim bmpOup As Bitmap
        Dim bmdOrg As System.Drawing.Imaging.BitmapData
        Dim bytOup() As Byte
        Dim bytOrg() As Byte
        Dim dblLum As Double
        Dim intX As Integer
        Dim intH As Integer
        Dim intPosOrg As Integer
        Dim intMask As Integer
        Dim intPosOup As Integer
        Dim intY As Integer
        Dim intStrideOup As Integer
        Dim intStrideOrg As Integer
        Dim intW As Integer
        Dim ms As New System.IO.MemoryStream()

        intW = bmp.Width
        intH = bmp.Height

        Dim ptrOup As System.IntPtr
        Dim ptrOrg As System.IntPtr
        Using bmpCopy As New Bitmap(bmp)
            bmdOrg = bmpCopy.LockBits(New Rectangle(0, 0, bmpCopy.Width, bmpCopy.Height), Imaging.ImageLockMode.[ReadOnly], Imaging.PixelFormat.Format24bppRgb)
            intStrideOrg = bmdOrg.Stride
            ptrOrg = bmdOrg.Scan0
            bytOrg = New Byte(intStrideOrg * bmpCopy.Height - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrOrg, bytOrg, 0, intStrideOrg * bmpCopy.Height)
            bmpCopy.UnlockBits(bmdOrg)
        End Using

        bmpOup = New Bitmap(intW, intH, Imaging.PixelFormat.Format1bppIndexed)
        bmpOup.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
        bmdOup = bmpOup.LockBits(New Rectangle(0, 0, intW, intH), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format1bppIndexed)
        ptrOup = bmdOup.Scan0
        intStrideOup = Math.Abs(bmdOup.Stride)
        ' The array has one byte beyond intH times the stride; only intH times the stride bytes
        ' are copied back into the bitmap.
        bytOup = New Byte(intH * intStrideOup) {}

        For intY = 0 To intH - 1
            For intX = 0 To intW - 1
                ' Bits are packed most significant first: x = 10 lands in byte 1 of the row with
                ' mask 128 / 2^2 = 32. Padding bits past the width stay 0.
                intPosOup = CInt(intY * intStrideOup + Int(intX / 8))
                intMask = CInt(128 / Math.Pow(2, intX Mod 8))
                intPosOrg = intY * intStrideOrg + intX * 3
                dblLum = GetLuminance(bytOrg(intPosOrg + 2), bytOrg(intPosOrg + 1), bytOrg(intPosOrg))
                If dblLum >= 255 * dblLuminanceCutOff Then
                    bytOup(intPosOup) = CByte(bytOup(intPosOup) Or intMask)
                Else
                    bytOup(intPosOup) = CByte(bytOup(intPosOup) And Not intMask)
                End If
            Next
        Next

        System.Runtime.InteropServices.Marshal.Copy(bytOup, 0, ptrOup, intH * intStrideOup)
        bmpOup.UnlockBits(bmdOup)
        bmpOup.Save(ms, Imaging.ImageFormat.Png)
        bmpOup.Dispose()
        Return ms
    End Function
    ''' <summary>
    ''' Weighted sum with the ITU-R BT.601 luma coefficients; the result ranges from 0 to 255. Pure
    ''' red gives 76.245.
    ''' </summary>
    Public Shared Function GetLuminance(ByVal bytR As Byte, ByVal bytG As Byte, ByVal bytB As Byte) As Double
        Return bytR * 0.299 + bytG * 0.587 + bytB * 0.114
    End Function
    Public Shared Function GetLuminance(ByVal clr As Color) As Double
        Return GetLuminance(clr.R, clr.G, clr.B)
    End Function
    ''' <summary>
    ''' Picks white text on dark backgrounds (luminance below 128) and black otherwise; pure red at
    ''' 76.2 gets white.
    ''' </summary>
    Public Shared Function GetForeColorByBackColor(ByVal clrBack As Color) As Color
        If GetLuminance(clrBack) < 128 Then
            Return Color.White
        Else
            Return Color.Black
        End If
    End Function
    ''' <summary>
    ''' Removes every run of digits wrapped in full-width lenticular brackets, for example 【0012】.
    ''' .NET's \d also matches full-width digits. Nothing in gives an empty string out.
    ''' </summary>
    Public Shared Function RemoveOrgParagraphNo(ByVal strText As String) As String
        Return System.Text.RegularExpressions.Regex.Replace("" & strText, System.Text.RegularExpressions.Regex.Escape("【") & "\d+" & System.Text.RegularExpressions.Regex.Escape("】"), "")
    End Function
    ''' <summary>
    ''' Maps two fixed codes to display strings with a case-sensitive match; any other value,
    ''' Nothing included, returns an empty string.
    ''' </summary>
    Public Shared Function GetAgentTypeName(ByVal strAgentType As String) As String
        Select Case strAgentType
            Case "LOWYER"
                Return "律师"
            Case "PAT_LOWYER"
                Return "专利代理人"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Drops one leading slash and turns every forward slash into a backslash, so
    ''' "/word/media/image1.png" becomes "word\media\image1.png".
    ''' </summary>
    Public Shared Function ConvUriToZipPath(ByVal strUri As String) As String
        Return Replace(System.Text.RegularExpressions.Regex.Replace("" & strUri, "^/", ""), "/", "\")
    End Function
    ''' <summary>
    ''' Recolours each rectangle of bmpTarget in place. Pixels that exactly equal tco.BackColor are
    ''' left alone; others become ForeColor when ExistColorData passes at 0.5 and BackColor
    ''' otherwise. Colours are always read from bmpOrg, which is a temporary clone when none is
    ''' given, so a target pixel already changed is never read back.
    ''' </summary>
    Public Shared Sub HighLightImage(ByVal bmpTarget As Bitmap, _
                 ByVal tco As TEXT_COLOR, _
                 ByVal arec() As Rectangle, _
                 Optional ByVal bmpOrg As Bitmap = Nothing)
        Dim blnDisposeOrg As Boolean = False
        Try
            If bmpOrg Is Nothing Then
                blnDisposeOrg = True
                bmpOrg = DirectCast(bmpTarget.Clone(), Bitmap)
            End If


            For intCnt As Integer = 0 To arec.Length - 1
                Dim recSelect As Rectangle = arec(intCnt)

                ' The clamp keeps the rectangle at least one pixel inside the right and bottom
                ' edges: with a width of 100, X=90 and W=10 give intR1 = -1, so the width becomes
                ' 9.
                Dim intR1 As Integer = bmpOrg.Width - (recSelect.X + recSelect.Width) - 1
                If intR1 < 0 Then
                    recSelect.Width += intR1
                End If
                Dim intR2 As Integer = bmpOrg.Height - (recSelect.Y + recSelect.Height) - 1
                If intR2 < 0 Then
                    recSelect.Height += intR2
                End If
                Dim ioneOrg As System.Drawing.Imaging.BitmapData
                Try
                    ioneOrg = bmpOrg.LockBits(recSelect, Imaging.ImageLockMode.[ReadOnly], Imaging.PixelFormat.Format24bppRgb)
                Catch ex As Exception
                    ' When a lock fails, the whole call stops; rectangles already processed keep
                    ' their new colours, and Finally still disposes the temporary clone.
                    clsLog_CW.WriteLog("clsPatStoryCommon_BL.HighLightImage", clsLog_CW.ERR_LEVEL.ERR, ex.ToString)
                    Exit Sub
                End Try

                Dim ione As System.Drawing.Imaging.BitmapData
                Dim lngSizeOrg As Integer = ioneOrg.Stride * recSelect.Height
                Dim bytOrgPix(0 To lngSizeOrg - 1) As Byte
                Dim intRgbOrgR As Integer = ioneOrg.Stride
                Dim intPosNowOrg As System.IntPtr = ioneOrg.Scan0
                System.Runtime.InteropServices.Marshal.Copy(intPosNowOrg, bytOrgPix, 0, lngSizeOrg)
                bmpOrg.UnlockBits(ioneOrg)

                Try
                    ione = bmpTarget.LockBits(recSelect, Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Catch ex As Exception
                    Exit Sub
                End Try
                Dim lngSize As Integer = ione.Stride * recSelect.Height
                Dim bytOupPix(0 To lngSize - 1) As Byte

                Dim intRgbOupR As Integer = ione.Stride

                Dim intPosNow As System.IntPtr = ione.Scan0
                System.Runtime.InteropServices.Marshal.Copy(intPosNow, bytOupPix, 0, lngSize)


                '開始位置
                Dim intPosMotoR As Integer
                Dim intX As Integer
                Dim intY As Integer

                Dim r As Byte
                Dim g As Byte
                Dim b As Byte

                For intX = 0 To recSelect.Width - 1
                    For intY = 0 To recSelect.Height - 1
                        ' One offset indexes both buffers because both locks cover the same
                        ' rectangle in the same 24bpp format and so share a stride.
                        intPosMotoR = (intY * intRgbOupR) + (intX * 3)


                        b = bytOrgPix(intPosMotoR)
                        g = bytOrgPix(intPosMotoR + 1)
                        r = bytOrgPix(intPosMotoR + 2)

                        If r = tco.BackColor.R AndAlso g = tco.BackColor.G AndAlso b = tco.BackColor.B Then Continue For

                        If ExistColorData(r, g, b, 0.5) Then

                            bytOupPix(intPosMotoR) = tco.ForeColor.B
                            bytOupPix(intPosMotoR + 1) = tco.ForeColor.G
                            bytOupPix(intPosMotoR + 2) = tco.ForeColor.R
                        Else
                            bytOupPix(intPosMotoR) = tco.BackColor.B
                            bytOupPix(intPosMotoR + 1) = tco.BackColor.G
                            bytOupPix(intPosMotoR + 2) = tco.BackColor.R

                        End If

                    Next intY

                Next intX

                ' The edited bytes are written back before UnlockBits; with ReadWrite, the unlock
                ' commits them to bmpTarget.
                System.Runtime.InteropServices.Marshal.Copy(bytOupPix, 0, intPosNow, ione.Stride * recSelect.Height)
                bmpTarget.UnlockBits(ione)

            Next

        Finally
            If blnDisposeOrg AndAlso bmpOrg IsNot Nothing Then bmpOrg.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Adds the two enum values and keeps the remainder after dividing by 4, and the result is
    ''' converted back to IMAGE_ANGLE.
    ''' </summary>
    Public Shared Function GetRotatedAngle(ByVal ang As IMAGE_ANGLE, _
                                           ByVal rot As IMAGE_ROTATION) As IMAGE_ANGLE
        Return (CInt(ang) + CInt(rot)) Mod 4
    End Function
    ''' <summary>
    ''' Returns the rotation that turns an image at angle 0 into the given angle; any other value,
    ''' including the zero angle, maps to None.
    ''' </summary>
    Public Shared Function AngleToRotationFrom0(ByVal ang As IMAGE_ANGLE) As IMAGE_ROTATION
        Select Case ang
            Case IMAGE_ANGLE.Angle90
                Return IMAGE_ROTATION.Rotate90
            Case IMAGE_ANGLE.Angle180
                Return IMAGE_ROTATION.Rotate180
            Case IMAGE_ANGLE.Angle270
                Return IMAGE_ROTATION.Rotate270
            Case Else
                Return IMAGE_ROTATION.None
        End Select
    End Function
    ''' <summary>
    ''' Rotates the bitmap in place with GDI+ RotateFlip, which turns clockwise; 90 and 270 swap
    ''' width and height. None and any unlisted value leave the bitmap unchanged.
    ''' </summary>
    Public Shared Sub RotateImage(ByVal bmp As Bitmap, _
                                  ByVal rot As IMAGE_ROTATION)
        Select Case rot
            Case IMAGE_ROTATION.Rotate90
                bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case IMAGE_ROTATION.Rotate180
                bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case IMAGE_ROTATION.Rotate270
                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select
    End Sub
End Class

' Converts and prepares raster images, and holds a few small text and rotation helpers.
' ConvRtfToTempImage pulls the hex data of the first RTF picture into a temp file, loads and
' scales it, flattens it onto white, and passes it to ConvImageToGrayScale for JPEG encoding
' before SaveTempImage stores the stream. ConvTransparentToWhite flattens onto white and normally
' hands the result to TrimImageMargin, which crops to the content plus a margin. GetShrinkSize is
' the sizing rule shared by ShrinkImage and GetTempImageFileList. GetLuminance drives the
' grayscale conversion, the 1-bit threshold and the choice of a foreground colour.
Option Strict Off
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Media.Imaging

Partial Public Class clsPatStory_Common_CW_BL

    ''' <summary>
    ''' Returns a grayscale JPEG temp file made from the first RTF picture, or Nothing when the RTF
    ''' has no usable picture or any step throws.
    ''' </summary>
    Public Shared Function ConvRtfToTempImage(strRtf As String) As clsUtil_CW.TempFile
        Dim bmpPict, bmpNew As Bitmap
        Dim bytPict() As Byte
        Dim tmpResult As clsUtil_CW.TempFile
        Dim g As Graphics
        Dim img As Image
        Dim intHeight, i, intLen, intPictHeight, intPictWidth, intWidth As Integer
        Dim mt As Match
        Dim ms As MemoryStream
        Dim strValue, strHex, strPict As String
        Dim strTempFile As String = ""
        Try
            ' Only the first \pict group is used, including any nested groups.
            ' Without a picture or either goal size, the method returns Nothing.
            mt = Regex.Match("" & strRtf, "\{\\pict((?>[^{}]+|\{(?<d>)|\}(?<-d>))*(?(d)(?!)))\}", RegexOptions.IgnoreCase)
            If mt.Success Then
                strPict = "" & mt.Groups(1).Value
            Else
                Return Nothing
            End If

            ' Both goal sizes must be present and parse as Integer; they set the pixel size the
            ' picture is scaled to below.
            mt = Regex.Match("" & strPict, "\\picwgoal(\d+)", RegexOptions.IgnoreCase)
            If mt.Success Then
                strValue = "" & mt.Groups(1).Value
                If Not Integer.TryParse(strValue, intPictWidth) Then
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

            mt = Regex.Match("" & strPict, "\\pichgoal(\d+)", RegexOptions.IgnoreCase)
            If mt.Success Then
                strValue = "" & mt.Groups(1).Value
                If Not Integer.TryParse(strValue, intPictHeight) Then
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

            ' Line breaks are removed so hex data split across RTF lines becomes one run, and a
            ' trailing whitespace character is dropped so the end-anchored match below can reach
            ' the hex.
            strPict = Regex.Replace("" & strPict, "[\n\r\t]", "")
            strPict = Regex.Replace("" & strPict, "\s$", "")
            ' Only the final unbroken hex run is taken, so a keyword separated from the data by a
            ' space is excluded, e.g. "\pichgoal300 89504e47" yields "89504e47".
            mt = Regex.Match("" & strPict, "[0-9A-Fa-f]+$")
            If mt.Success Then
                strValue = mt.Value
                ' Two hex characters make one byte.
                intLen = CInt(Len(strValue) / 2)
                ReDim bytPict(intLen - 1)
                For i = 0 To intLen - 1
                    strHex = Mid(strValue, i * 2 + 1, 2)
                    bytPict(i) = Convert.ToByte(strHex, 16)
                Next
            Else
                Return Nothing
            End If

            ' The bytes go to a file because Image.FromFile needs a path; that file stays locked
            ' until img is disposed.
            strTempFile = Path.GetTempFileName()
            Using fs As New FileStream(strTempFile, FileMode.Create, FileAccess.Write)
                fs.Write(bytPict, 0, bytPict.Length)
            End Using

            img = Image.FromFile(strTempFile)
            ' RTF goal sizes are in twips, and dividing by 15 gives pixels at 96 dpi, e.g. a
            ' picwgoal of 1500 gives a width of 100.
            bmpPict = New Bitmap(img, CInt(Math.Floor(intPictWidth * 0.06666666666666667)), CInt(Math.Floor(intPictHeight * 0.06666666666666667)))

            ' When the last column is fully transparent it is dropped by using Width - 1;
            ' otherwise the full width is kept. The row loop below does the same for the last row.
            intWidth = bmpPict.Width - 1
            For i = 0 To bmpPict.Height - 1
                If bmpPict.GetPixel(bmpPict.Width - 1, i) <> Color.FromArgb(0, 0, 0, 0) Then
                    intWidth += 1
                    Exit For
                End If
            Next

            intHeight = bmpPict.Height - 1
            For i = 0 To bmpPict.Width - 1
                If bmpPict.GetPixel(i, bmpPict.Height - 1) <> Color.FromArgb(0, 0, 0, 0) Then
                    intHeight += 1
                    Exit For
                End If
            Next

            ' Drawing onto a white 24bpp bitmap replaces transparency with white before the
            ' grayscale step.
            bmpNew = New Bitmap(intWidth, intHeight, PixelFormat.Format24bppRgb)
            g = Graphics.FromImage(bmpNew)
            g.Clear(Color.White)
            g.DrawImage(bmpPict, 0, 0, intWidth, intHeight)
            g.Dispose()
            bmpPict.Dispose()
            img.Dispose()

            ms = ConvImageToGrayScale(bmpNew, IMAGE_DEFAULT_LEVEL_GRAYSCALE, 96, 96)
            bmpNew.Dispose()
            tmpResult = SaveTempImage(ms)
        Catch ex As Exception
            tmpResult = Nothing
        Finally
            ' img is disposed before the delete because Image.FromFile keeps the file locked until
            ' then.
            If img IsNot Nothing Then img.Dispose()
            If strTempFile <> "" AndAlso File.Exists(strTempFile) Then
                Try
                    File.Delete(strTempFile)
                Catch
                End Try
            End If
        End Try
        Return tmpResult
    End Function

    ''' <summary>
    ''' Draws the image onto a white 24bpp canvas with the source dpi, so transparent areas become
    ''' white, and by default crops the margins; the caller owns the returned bitmap.
    ''' </summary>
    Public Shared Function ConvTransparentToWhite(bmpBase As Bitmap, Optional blnTrimImageMargin As Boolean = True) As Bitmap
        Dim bmpResult As Bitmap
        Dim intHeight As Integer
        Dim intWidth As Integer = bmpBase.Width
        intHeight = bmpBase.Height
        Using bmpWork As New Bitmap(intWidth, intHeight, PixelFormat.Format24bppRgb)
            ' libgdiplus (Mono) reads 0 dpi where GDI+ reads 96 (a BMP, a JPEG without dpi), and SetResolution(0, 0) throws.
            bmpWork.SetResolution(If(bmpBase.HorizontalResolution > 0, bmpBase.HorizontalResolution, 96), If(bmpBase.VerticalResolution > 0, bmpBase.VerticalResolution, 96))
            Using g As Graphics = Graphics.FromImage(bmpWork)
                g.Clear(Color.White)
                g.DrawImage(bmpBase, 0, 0, intWidth, intHeight)
            End Using
            ' TrimImageMargin returns a new bitmap, so disposing bmpWork at End Using does not
            ' affect the result.
            If blnTrimImageMargin Then
                Return TrimImageMargin(bmpWork)
            End If
            ' A clone is needed because bmpWork is disposed when the Using block ends.
            bmpResult = CType(bmpWork.Clone(), Bitmap)
        End Using
        Return bmpResult
    End Function

    ''' <summary>
    ''' Crops to the area where ExistColorData finds colour at threshold 0.95, plus 20 pixels on
    ''' each side clamped to the image; bmpBase is left unchanged.
    ''' </summary>
    Public Shared Function TrimImageMargin(bmpBase As Bitmap) As Bitmap
        Dim blnFound As Boolean
        Dim bmpData As BitmapData
        Dim bmpResult As Bitmap
        Dim bytData() As Byte
        Dim intBottom, intHeight, intPos, intLeft, intRight, intBytes, intStride, intTop As Integer
        Dim intWidth As Integer = bmpBase.Width
        intHeight = bmpBase.Height
        Dim rect As Rectangle
        Dim ptr As IntPtr
        Using bmpWork As New Bitmap(intWidth, intHeight, PixelFormat.Format24bppRgb)
            bmpWork.SetResolution(bmpBase.HorizontalResolution, bmpBase.VerticalResolution)
            Using g As Graphics = Graphics.FromImage(bmpWork)
                g.Clear(Color.White)
                g.DrawImage(bmpBase, 0, 0, intWidth, intHeight)
            End Using

            intTop = 0
            intBottom = bmpWork.Height - 1
            intLeft = 0
            intRight = bmpWork.Width - 1

            rect = New Rectangle(0, 0, intWidth, intHeight)
            ' Pixels are copied to a managed array once; each row starts at y * Stride because
            ' GDI+ pads rows, and the bytes of each pixel are blue, green, red in that order.
            bmpData = bmpWork.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            ptr = bmpData.Scan0
            intStride = bmpData.Stride
            intBytes = intStride * intHeight
            ReDim bytData(intBytes - 1)
            Marshal.Copy(ptr, bytData, 0, intBytes)
            bmpWork.UnlockBits(bmpData)

            blnFound = False
            ' The scans run top, bottom, left, right; each later scan runs only when the earlier
            ' one found content.
            For y As Integer = 0 To bmpWork.Height - 1
                For x As Integer = 0 To bmpWork.Width - 1
                    intPos = y * intStride + x * 3
                    If ExistColorData(bytData(intPos), bytData(intPos + 1), bytData(intPos + 2), 0.95) Then
                        intTop = y
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then
                    Exit For
                End If
            Next

            If blnFound Then
                blnFound = False
                For y As Integer = bmpWork.Height - 1 To 0 Step -1
                    For x As Integer = 0 To bmpWork.Width - 1
                        intPos = y * intStride + x * 3
                        If ExistColorData(bytData(intPos), bytData(intPos + 1), bytData(intPos + 2), 0.95) Then
                            intBottom = y
                            blnFound = True
                            Exit For
                        End If
                    Next
                    If blnFound Then
                        Exit For
                    End If
                Next

                If blnFound Then
                    blnFound = False
                    ' The left and right scans only look at rows intTop to intBottom, since rows
                    ' outside them hold no content.
                    For x As Integer = 0 To bmpWork.Width - 1
                        For y As Integer = intTop To intBottom
                            intPos = y * intStride + x * 3
                            If ExistColorData(bytData(intPos), bytData(intPos + 1), bytData(intPos + 2), 0.95) Then
                                intLeft = x
                                blnFound = True
                                Exit For
                            End If
                        Next
                        If blnFound Then
                            Exit For
                        End If
                    Next

                    If blnFound Then
                        blnFound = False
                        For x As Integer = bmpWork.Width - 1 To 0 Step -1
                            For y As Integer = intTop To intBottom
                                intPos = y * intStride + x * 3
                                If ExistColorData(bytData(intPos), bytData(intPos + 1), bytData(intPos + 2), 0.95) Then
                                    intRight = x
                                    blnFound = True
                                    Exit For
                                End If
                            Next
                            If blnFound Then
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            ' The margin is added after the scans and clamped to the bitmap. For example, content
            ' in rows 100..200 and columns 50..300 of a 500x400 image gives the rectangle X=30,
            ' Y=80, width 291, height 141.
            intTop -= 20
            If intTop < 0 Then
                intTop = 0
            End If
            intLeft -= 20
            If intLeft < 0 Then
                intLeft = 0
            End If
            intBottom += 20
            If intBottom >= bmpWork.Height Then
                intBottom = bmpWork.Height - 1
            End If
            intRight += 20
            If intRight >= bmpWork.Width Then
                intRight = bmpWork.Width - 1
            End If

            ' When no content is found the bounds keep their starting values, so the whole image
            ' is returned.
            rect = New Rectangle(intLeft, intTop, intRight - intLeft + 1, intBottom - intTop + 1)
            bmpResult = bmpWork.Clone(rect, PixelFormat.Format24bppRgb)
        End Using
        Return bmpResult
    End Function

    ''' <summary>
    ''' Returns a new 24bpp copy resampled to the size from GetShrinkSize, drawn on white with the
    ''' source dpi; a zero limit lets GetShrinkSize pick a default.
    ''' </summary>
    Public Shared Function ShrinkImage(bmpBase As Bitmap, Optional intMaxWidth As Integer = 0, Optional intMaxHeight As Integer = 0) As Bitmap
        Dim bmpResult As Bitmap
        Dim intHeight, intWidth As Integer
        Dim sizNew As Size = GetShrinkSize(bmpBase.Size, intMaxWidth, intMaxHeight)
        intWidth = sizNew.Width
        intHeight = sizNew.Height
        bmpResult = New Bitmap(intWidth, intHeight, PixelFormat.Format24bppRgb)
        bmpResult.SetResolution(bmpBase.HorizontalResolution, bmpBase.VerticalResolution)
        Using g As Graphics = Graphics.FromImage(bmpResult)
            g.Clear(Color.White)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.DrawImage(bmpBase, 0, 0, intWidth, intHeight)
        End Using
        Return bmpResult
    End Function

    ''' <summary>
    ''' Decodes each frame of an image file and writes it, shrunk when needed, to its own TempFile;
    ''' an empty path or a missing file gives an empty list.
    ''' </summary>
    Public Shared Function GetTempImageFileList(strFile As String) As List(Of clsUtil_CW.TempFile)
        Dim lstResult As New List(Of clsUtil_CW.TempFile)
        If strFile = "" OrElse Not File.Exists(strFile) Then
            Return lstResult
        End If
        Using fs As New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim decoder As BitmapDecoder = BitmapDecoder.Create(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
            Dim intCount As Integer = decoder.Frames.Count
            For i As Integer = 0 To intCount - 1
                Dim frmOrg, frmSave As BitmapFrame
                Dim encoder As BitmapEncoder
                Dim sizOrg, sizNew As Size
                Dim tmpFile As clsUtil_CW.TempFile
                Dim bmpTrans As TransformedBitmap

                tmpFile = New clsUtil_CW.TempFile("", False)
                frmOrg = decoder.Frames(i)
                frmSave = frmOrg
                sizOrg = New Size(frmOrg.PixelWidth, frmOrg.PixelHeight)
                ' Passing 0 for both limits selects the default limits, oriented to the frame's
                ' shape.
                sizNew = GetShrinkSize(sizOrg, 0, 0)
                If sizNew <> sizOrg Then
                    bmpTrans = New TransformedBitmap(frmOrg, New System.Windows.Media.ScaleTransform(sizNew.Width / sizOrg.Width, sizNew.Height / sizOrg.Height))
                    frmSave = BitmapFrame.Create(bmpTrans)
                End If

                ' GIF and JPEG sources keep their format; every other decoder type is saved as
                ' PNG, so each frame of a multi-frame file becomes a separate PNG.
                If TypeOf decoder Is GifBitmapDecoder Then
                    encoder = New GifBitmapEncoder()
                ElseIf TypeOf decoder Is JpegBitmapDecoder Then
                    encoder = New JpegBitmapEncoder()
                Else
                    encoder = New PngBitmapEncoder()
                End If
                encoder.Frames.Add(frmSave)
                Using fsOut As New FileStream(tmpFile.FileName, FileMode.Create)
                    encoder.Save(fsOut)
                End Using
                lstResult.Add(tmpFile)
            Next
        End Using
        Return lstResult
    End Function

    ''' <summary>
    ''' Scales a size down to fit within the limits with its aspect ratio kept; a size that already
    ''' fits is returned unchanged and sizes are never enlarged.
    ''' </summary>
    Public Shared Function GetShrinkSize(sizBase As Size, Optional intMaxWidth As Integer = 0, Optional intMaxHeight As Integer = 0) As Size
        Dim dblRate As Double
        Dim dblRateW As Double = 1
        Dim dblRateH As Double = 1
        Dim intNewHeight As Integer
        Dim intLong As Integer = IMAGE_MAX_HEIGHT
        Dim intShort As Integer = IMAGE_MAX_WIDTH

        ' With no limits, a portrait size gets IMAGE_MAX_WIDTH across and IMAGE_MAX_HEIGHT down,
        ' while a landscape or square size gets them swapped; a single zero limit is filled from
        ' its constant.
        If intMaxWidth = 0 AndAlso intMaxHeight = 0 Then
            If sizBase.Height > sizBase.Width Then
                intMaxWidth = intShort
                intMaxHeight = intLong
            Else
                intMaxWidth = intLong
                intMaxHeight = intShort
            End If
        ElseIf intMaxWidth = 0 Then
            intMaxWidth = IMAGE_MAX_WIDTH
        ElseIf intMaxHeight = 0 Then
            intMaxHeight = IMAGE_MAX_HEIGHT
        End If

        If sizBase.Width > intMaxWidth Then
            dblRateW = intMaxWidth / sizBase.Width
        End If
        If sizBase.Height > intMaxHeight Then
            dblRateH = intMaxHeight / sizBase.Height
        End If
        ' The smaller ratio is used so both sides fit. For example, 2000x1000 with limits 1000x800
        ' gives ratios 0.5 and 0.8, so 0.5 is used and the result is 1000x500.
        If dblRateW < dblRateH Then
            dblRate = dblRateW
        Else
            dblRate = dblRateH
        End If

        If dblRate < 1 Then
            ' Rounding up is capped at the limit so a fractional result cannot exceed it.
            Dim intNewWidth As Integer = CInt(Math.Min(CDbl(intMaxWidth), Math.Ceiling(sizBase.Width * dblRate)))
            intNewHeight = CInt(Math.Min(CDbl(intMaxHeight), Math.Ceiling(sizBase.Height * dblRate)))
            Dim sizNew As New Size(intNewWidth, intNewHeight)
            Return sizNew
        End If
        Return sizBase
    End Function

    ''' <summary>
    ''' Encodes the bitmap as an 8-bit grayscale JPEG at the given dpi and quality and returns the
    ''' stream; bmp itself is left unchanged.
    ''' </summary>
    Public Shared Function ConvImageToGrayScale(bmp As Bitmap, Optional intQualityLevel As Integer = IMAGE_DEFAULT_LEVEL_GRAYSCALE, Optional intDpiX As Integer = 96, Optional intDpiY As Integer = 96) As MemoryStream
        Dim bmpData As BitmapData
        Dim palette As BitmapPalette
        Dim bmpSource As BitmapSource
        Dim bytGray(), bytOrg() As Byte
        Dim encoder As JpegBitmapEncoder
        Dim x As Integer
        Dim intPos As Integer = 0
        Dim y, intStride As Integer
        Dim msResult As New MemoryStream()

        ' The quality is clamped to 1..IMAGE_DEFAULT_LEVEL_MAX before it reaches the encoder.
        If intQualityLevel < 1 Then
            intQualityLevel = 1
        ElseIf intQualityLevel > IMAGE_DEFAULT_LEVEL_MAX Then
            intQualityLevel = IMAGE_DEFAULT_LEVEL_MAX
        End If

        Dim ptr As IntPtr
        ' The copy is locked as 24bpp so that whatever the source format is, the bytes read are
        ' blue, green, red per pixel.
        Using bmpWork As New Bitmap(bmp)
            ReDim bytGray(bmpWork.Height * bmpWork.Width - 1)
            bmpData = bmpWork.LockBits(New Rectangle(0, 0, bmpWork.Width, bmpWork.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            intStride = bmpData.Stride
            ptr = bmpData.Scan0
            ReDim bytOrg(intStride * bmpWork.Height - 1)
            Marshal.Copy(ptr, bytOrg, 0, intStride * bmpWork.Height)
            bmpWork.UnlockBits(bmpData)
        End Using

        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                intPos = y * intStride + x * 3
                ' The gray buffer is tightly packed with one byte per pixel, while the source row
                ' offset still uses its padded stride; CByte rounds the luminance, which stays
                ' within 0..255 because the weights add up to 1.
                bytGray(x + y * bmp.Width) = CByte(GetLuminance(bytOrg(intPos + 2), bytOrg(intPos + 1), bytOrg(intPos)))
                intPos += 3
            Next
        Next

        palette = BitmapPalettes.Gray256
        ' The stride passed here is the width because Gray8 uses one byte per pixel and bytGray
        ' has no row padding.
        bmpSource = BitmapSource.Create(bmp.Width, bmp.Height, intDpiX, intDpiY, System.Windows.Media.PixelFormats.Gray8, palette, bytGray, bmp.Width)
        encoder = New JpegBitmapEncoder()
        encoder.QualityLevel = intQualityLevel
        encoder.Frames.Add(BitmapFrame.Create(bmpSource))
        ' After Save the stream position is at its end, so a reader must seek to 0 first.
        encoder.Save(msResult)
        Return msResult
    End Function

    ''' <summary>
    ''' Returns a PNG of a 1-bit image in which pixels with luminance at least 255 *
    ''' dblLuminanceCutOff get palette index 1 and all other pixels get index 0.
    ''' </summary>
    Public Shared Function ConvImageTo1bbpIndexed(bmp As Bitmap, dblLuminanceCutOff As Double) As MemoryStream
        Dim bmpDataNew As BitmapData
        Dim bmpNew As Bitmap
        Dim bmpDataOrg As BitmapData
        Dim bytNew(), bytOrg() As Byte
        Dim dblLuminance As Double
        Dim x, intHeight, intPosOrg, intBit, intPosNew, y, intStrideNew, intStrideOrg, intWidth As Integer
        Dim msResult As New MemoryStream()
        intWidth = bmp.Width
        intHeight = bmp.Height
        Dim ptrNew As IntPtr
        Dim rect As Rectangle
        Dim ptrOrg As IntPtr

        Using bmpWork As New Bitmap(bmp)
            bmpDataOrg = bmpWork.LockBits(New Rectangle(0, 0, bmpWork.Width, bmpWork.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            intStrideOrg = bmpDataOrg.Stride
            ptrOrg = bmpDataOrg.Scan0
            ReDim bytOrg(intStrideOrg * bmpWork.Height - 1)
            Marshal.Copy(ptrOrg, bytOrg, 0, intStrideOrg * bmpWork.Height)
            bmpWork.UnlockBits(bmpDataOrg)
        End Using

        ' A new Format1bppIndexed bitmap uses the GDI+ default palette of black for index 0 and
        ' white for index 1.
        bmpNew = New Bitmap(intWidth, intHeight, PixelFormat.Format1bppIndexed)
        bmpNew.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
        rect = New Rectangle(0, 0, intWidth, intHeight)
        bmpDataNew = bmpNew.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format1bppIndexed)
        ptrNew = bmpDataNew.Scan0
        intStrideNew = Math.Abs(bmpDataNew.Stride)
        ReDim bytNew(intHeight * intStrideNew)

        For y = 0 To intHeight - 1
            For x = 0 To intWidth - 1
                ' Eight pixels share a byte, most significant bit first: x = 0 uses mask 128, x =
                ' 7 uses mask 1, and x = 8 starts the next byte with 128.
                intPosNew = CInt(y * intStrideNew + Int(x / 8))
                intBit = CInt(128 / 2 ^ (x Mod 8))
                intPosOrg = y * intStrideOrg + x * 3
                dblLuminance = GetLuminance(bytOrg(intPosOrg + 2), bytOrg(intPosOrg + 1), bytOrg(intPosOrg))
                ' For example, a cutoff of 0.5 gives a threshold of 127.5, so gray (128,128,128)
                ' with luminance 128 becomes white.
                If dblLuminance >= 255 * dblLuminanceCutOff Then
                    bytNew(intPosNew) = CByte(bytNew(intPosNew) Or intBit)
                Else
                    bytNew(intPosNew) = CByte(bytNew(intPosNew) And Not intBit)
                End If
            Next
        Next

        Marshal.Copy(bytNew, 0, ptrNew, intHeight * intStrideNew)
        bmpNew.UnlockBits(bmpDataNew)
        bmpNew.Save(msResult, ImageFormat.Png)
        bmpNew.Dispose()
        Return msResult
    End Function

    ''' <summary>
    ''' Weighted sum of the channels; the weights add up to 1, so the result lies between 0 and 255.
    ''' </summary>
    Public Shared Function GetLuminance(bytR As Byte, bytG As Byte, bytB As Byte) As Double
        Return bytR * 0.299 + bytG * 0.587 + bytB * 0.114
    End Function

    Public Shared Function GetLuminance(clr As Color) As Double
        Return GetLuminance(clr.R, clr.G, clr.B)
    End Function

    ''' <summary>
    ''' For example, blue (0,0,255) has luminance 29.07 and gets white text, while yellow
    ''' (255,255,0) has 225.9 and gets black.
    ''' </summary>
    Public Shared Function GetForeColorByBackColor(clrBack As Color) As Color
        If GetLuminance(clrBack) < 128 Then
            Return Color.White
        End If
        Return Color.Black
    End Function

    ''' <summary>
    ''' Removes every 【digits】 marker, e.g. "【0012】text" becomes "text"; Nothing yields "".
    ''' </summary>
    Public Shared Function RemoveOrgParagraphNo(strText As String) As String
        Return Regex.Replace("" & strText, Regex.Escape("【") & "\d+" & Regex.Escape("】"), "")
    End Function

    ''' <summary>
    ''' Maps the two agent codes to display labels; any other value yields "".
    ''' </summary>
    Public Shared Function GetAgentTypeName(strAgentType As String) As String
        Select Case strAgentType
            Case "LOWYER"
                Return "律师"
            Case "PAT_LOWYER"
                Return "专利代理人"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Drops one leading slash and turns the rest into backslashes, e.g. "/word/media/image1.png"
    ''' becomes "word\media\image1.png".
    ''' </summary>
    Public Shared Function ConvUriToZipPath(strUri As String) As String
        Return Replace(Regex.Replace("" & strUri, "^/", ""), "/", "\")
    End Function

    ''' <summary>
    ''' Recolours each rectangle of bmpTarget using the colours read from bmpOrg, so both bitmaps
    ''' are taken to share the same size.
    ''' </summary>
    Public Shared Sub HighLightImage(bmpTarget As Bitmap, tco As HilightTextColor.TEXT_COLOR, arec As Rectangle(), Optional bmpOrg As Bitmap = Nothing)
        Dim blnDispose As Boolean = False
        Try
            ' Without a source the target is cloned, so all reads come from the unchanged pixels;
            ' the clone is disposed in Finally.
            If bmpOrg Is Nothing Then
                blnDispose = True
                bmpOrg = CType(bmpTarget.Clone(), Bitmap)
            End If

            For i As Integer = 0 To arec.Length - 1
                Dim bmpData As BitmapData
                Dim bytB, bytG, bytR As Byte
                Dim bytOrg(), bytTarget() As Byte
                Dim intPos, intStride As Integer
                Dim rec As Rectangle
                Dim ptr As IntPtr
                Dim intOverHeight, intOverWidth As Integer

                rec = arec(i)
                ' A rectangle that runs past the bitmap is shortened. For example, width 100 with
                ' X=90 and Width=20 gives -11, so the width becomes 9.
                intOverWidth = bmpOrg.Width - (rec.X + rec.Width) - 1
                If intOverWidth < 0 Then
                    rec.Width += intOverWidth
                End If
                intOverHeight = bmpOrg.Height - (rec.Y + rec.Height) - 1
                If intOverHeight < 0 Then
                    rec.Height += intOverHeight
                End If

                ' A lock failure ends the whole call, so the remaining rectangles are not
                ' processed.
                Try
                    bmpData = bmpOrg.LockBits(rec, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                Catch ex As Exception
                    clsLog_CW.WriteLog("clsPatStoryCommon_BL.HighLightImage", clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
                    Return
                End Try
                intStride = bmpData.Stride
                ptr = bmpData.Scan0
                ReDim bytOrg(intStride * rec.Height - 1)
                Marshal.Copy(ptr, bytOrg, 0, intStride * rec.Height)
                bmpOrg.UnlockBits(bmpData)

                Try
                    bmpData = bmpTarget.LockBits(rec, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
                Catch ex As Exception
                    Return
                End Try
                intStride = bmpData.Stride
                ptr = bmpData.Scan0
                ReDim bytTarget(intStride * rec.Height - 1)
                Marshal.Copy(ptr, bytTarget, 0, intStride * rec.Height)

                ' One intPos indexes both buffers because both locks use the same rectangle and
                ' format, so their strides are equal.
                For x As Integer = 0 To rec.Width - 1
                    For y As Integer = 0 To rec.Height - 1
                        intPos = y * intStride + x * 3
                        bytB = bytOrg(intPos)
                        bytG = bytOrg(intPos + 1)
                        bytR = bytOrg(intPos + 2)
                        ' Pixels already equal to the background colour are left as they are;
                        ' every other pixel becomes the foreground colour when ExistColorData
                        ' passes at 0.5, and the background colour when it does not.
                        If bytR <> tco.BackColor.R OrElse bytG <> tco.BackColor.G OrElse bytB <> tco.BackColor.B Then
                            If ExistColorData(bytR, bytG, bytB, 0.5) Then
                                bytTarget(intPos) = tco.ForeColor.B
                                bytTarget(intPos + 1) = tco.ForeColor.G
                                bytTarget(intPos + 2) = tco.ForeColor.R
                            Else
                                bytTarget(intPos) = tco.BackColor.B
                                bytTarget(intPos + 1) = tco.BackColor.G
                                bytTarget(intPos + 2) = tco.BackColor.R
                            End If
                        End If
                    Next
                Next

                ' Writing the bytes back before UnlockBits is what applies the change to
                ' bmpTarget.
                Marshal.Copy(bytTarget, 0, ptr, intStride * rec.Height)
                bmpTarget.UnlockBits(bmpData)
            Next
        Finally
            If blnDispose AndAlso bmpOrg IsNot Nothing Then
                bmpOrg.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The result is the sum of the two underlying enum values, wrapped with Mod 4.
    ''' </summary>
    Public Shared Function GetRotatedAngle(ang As IMAGE_ANGLE, rot As IMAGE_ROTATION) As IMAGE_ANGLE
        Return CType((ang + rot) Mod 4, IMAGE_ANGLE)
    End Function

    ''' <summary>
    ''' Gives the rotation that turns a 0-degree image to the given angle; any angle not listed
    ''' yields None.
    ''' </summary>
    Public Shared Function AngleToRotationFrom0(ang As IMAGE_ANGLE) As IMAGE_ROTATION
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
    ''' Rotates the bitmap in place, clockwise; 90 and 270 swap its width and height, and any other
    ''' value leaves it unchanged.
    ''' </summary>
    Public Shared Sub RotateImage(bmp As Bitmap, rot As IMAGE_ROTATION)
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

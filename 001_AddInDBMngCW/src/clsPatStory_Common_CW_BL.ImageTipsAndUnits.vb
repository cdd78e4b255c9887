' Builds highlighted renderings of a patent drawing and lays out explanatory tips for its
' reference signs around the drawing. GetImage loads the image file held in m_tmpImage and paints
' each sign's rectangles from m_lstFigureSignInfo in a color. It can then shrink the result, and
' it rotates it last. SortTip places one tip per sign that also appears in the caller's list,
' using GetInnerImageMargin to let tips overlap the blank band on the chosen side; it stores the
' extra room needed in the m_int*Margin fields and the side in m_reg. AddSignInfo maintains the
' sign-to-rectangle map both rely on, and SetInit must run first so the file, size and shrink
' ratio are set.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Imaging
Imports System.ComponentModel


Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class PatentDocImage : Implements IDisposable

        ''' <summary>
        ''' 拽示区域
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TIP_SORT_REGION
            ''' <summary>
            ''' None is not offered in the selection ComboBox; passing it to SortTip clears every
            ''' tip position instead of laying tips out.
            ''' </summary>
            None
            Top
            Bottom
            Left
            Right
        End Enum


        Public Delegate Sub TipFontSizeChangedEventHandler(sender As Object, e As EventArgs)

        ''' <summary>
        ''' 拽示区域位置选择用的ComboBox设置
        ''' </summary>
        ''' <param name="cbo">位置选择用の ComboBox</param>
        ''' <param name="reg">默认的位置</param>
        ''' <remarks></remarks>
        Public Shared Sub SetCboTipRegion(cbo As ComboBox, Optional reg As PatentDocImage.TIP_SORT_REGION = PatentDocImage.TIP_SORT_REGION.Right)
            ' Binds the ComboBox to an in-memory table so SelectedValue yields the enum value
            ' itself; rows appear in the order Right, Top, Left, Bottom.
            Dim dt As New DataTable

            dt.Columns.Add("ID", GetType(PatentDocImage.TIP_SORT_REGION))
            dt.Columns.Add("TEXT", GetType(String))

            dt.Rows.Add(TIP_SORT_REGION.Right, "右边")
            dt.Rows.Add(TIP_SORT_REGION.Top, "上边")
            dt.Rows.Add(TIP_SORT_REGION.Left, "左边")
            dt.Rows.Add(TIP_SORT_REGION.Bottom, "下边")
            dt.AcceptChanges()

            With cbo
                .DataSource = dt
                .ValueMember = "ID"
                .DisplayMember = "TEXT"
                ' With None no selection is forced, so the combo keeps whatever item the data
                ' binding selected.
                If reg <> TIP_SORT_REGION.None Then
                    .SelectedValue = reg
                End If
            End With
        End Sub

        ''' <summary>
        ''' 取得指定角度的突出显示图片
        ''' </summary>
        ''' <param name="ang">旋转角度</param>
        ''' <param name="asgn">高亮显示的符号</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetImage(ang As IMAGE_ANGLE, ParamArray asgn() As PatentDocSign) As Bitmap
            ' Full-size image (not shrunk) at the given angle, highlighting only the passed signs,
            ' with automatically chosen colors unless a sign has UsedColor set.
            Return GetImage(Nothing, False, False, ang, asgn)
        End Function

        ''' <summary>
        ''' 根据符号字串，取得突出显示的图片
        ''' </summary>
        ''' <param name="ang">指定图片旋转角度</param>
        ''' <param name="blnKeepHilight">如果解释内容中有高亮，是否保留原来图片中的高亮色彩；默认为False</param>
        ''' <param name="asgn">需要高亮的符号字串</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetImage(ang As IMAGE_ANGLE, blnKeepHilight As Boolean, ParamArray asgn() As PatentDocSign) As Bitmap
            ' Same as the previous overload, but with blnKeepHilight a sign whose colors are not
            ' the default keeps them instead of receiving a new automatic pair.
            Return GetImage(Nothing, False, blnKeepHilight, ang, asgn)
        End Function

        ''' <summary>
        ''' 取得突出显示的图片
        ''' </summary>
        ''' <param name="lstSign">指定所有的重点符号字串及其标记色彩</param>
        ''' <param name="asgn">指定增加的重点符号</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetImage(lstSign As List(Of PatentDocSign), ParamArray asgn() As PatentDocSign) As Bitmap
            ' Shrunk image at the stored Angle; every sign in lstSign with UsedColor is
            ' highlighted together with asgn, and the remaining signs of lstSign are reset to
            ' their default color unless UsedColor is set.
            Return GetImage(lstSign, True, False, Me.Angle, asgn)
        End Function

        ''' <summary>
        ''' 取得突出显示的图片
        ''' </summary>
        ''' <param name="arec">指定需要标记的区域</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetImage(arec() As Rectangle) As Bitmap
            ' Marks arbitrary rectangles in white on red, ignoring sign data; the image is shrunk
            ' and uses the stored Angle.
            Return GetImage(Nothing, True, False, Me.Angle, New PatentDocSign() {}, arec)
        End Function

        ''' <summary>
        ''' 取得突出显示的图片
        ''' </summary>
        ''' <param name="lstSign">指定所有的重点符号字串及其标记色彩</param>
        ''' <param name="blnShrinkDocSize">是否要缩小图片大小</param>
        ''' <param name="blnKeepHilight">如果解释内容中有高亮，是否保留原来图片中的高亮色彩；默认为False</param>
        ''' <param name="ang">指定图片旋转角度</param>
        ''' <param name="asgn">指定增加的重点符号</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetImage(lstSign As List(Of PatentDocSign), blnShrinkDocSize As Boolean, blnKeepHilight As Boolean, ang As IMAGE_ANGLE, asgn() As PatentDocSign, Optional arec() As Rectangle = Nothing) As Bitmap
            Dim lstRec As New List(Of Rectangle)
            Dim lstColor As New List(Of Color)
            Dim lstSignAll As New List(Of PatentDocSign)
            Dim lstSignHilight As New List(Of PatentDocSign)
            Dim imgTemp As Bitmap

            ' The warning back color is seeded into the list of taken colors before any automatic
            ' color is handed out below.
            lstColor.Add(PatentDocSign.DEFAULT_BACK_COLOR_WARN)

            ' The file is copied onto a new bitmap so the file handle is released when the Using
            ' ends, and so a Graphics object can draw on it whatever the source pixel format is.
            Using imgOri As New Bitmap(m_tmpImage.FileName)
                Dim wTemp As Integer = imgOri.Width
                Dim hTemp As Integer = imgOri.Height

                Using imgWorking As New Bitmap(wTemp, hTemp)
                    Using g As Graphics = Graphics.FromImage(imgWorking)
                        g.DrawImage(imgOri, 0, 0, wTemp, hTemp)
                    End Using

                    ' In rectangle mode the sign lists stay empty and only arec is painted.
                    If arec Is Nothing Then
                        If lstSign IsNot Nothing Then
                            ' Signs flagged UsedColor are highlighted and their back colors
                            ' registered as taken; the whole list is remembered so leftover signs
                            ' can be reset afterwards.
                            lstSignHilight = lstSign.FindAll(Function(x) x.UsedColor)

                            lstSignAll.AddRange(lstSign)
                            lstColor.AddRange((From c As PatentDocSign In lstSign Where c.UsedColor).Select(Function(c) c.BackColor))
                        End If

                        lstSignHilight.AddRange(asgn)
                        ' Distinct removes a sign that arrives both from lstSign and from asgn, so
                        ' it is painted and colored once.
                        lstSignHilight = lstSignHilight.Distinct.ToList
                    End If

                    ' imgWork2 is cloned before any painting, so it keeps the unmarked pixels and
                    ' is passed to HighLightImage next to the bitmap being marked.
                    Using imgWork2 As Bitmap = imgWorking.Clone
                        If arec Is Nothing Then
                            Dim hltText As HilightTextColor.TEXT_COLOR

                            '标记符号
                            For Each sgn As PatentDocSign In lstSignHilight '要标记的符号
                                lstRec.Clear()

                                ' Gathers the rectangles of every figure entry with this sign
                                ' text; a sign with no entries still gets colors assigned, but
                                ' nothing is painted.
                                For Each fig As FigureSignInfo In m_lstFigureSignInfo.FindAll(Function(x) x.Sign = sgn.Sign)    '所在图的定义
                                    lstRec.AddRange(fig.SignAreaList) '相关的坐标
                                Next

                                ' Explicit colors win: a UsedColor sign, or with blnKeepHilight
                                ' any sign with non-default colors, is painted in its own fore and
                                ' back colors.
                                If sgn.UsedColor OrElse (blnKeepHilight AndAlso Not sgn.IsDefaultColor) Then    '指定了使用标记色彩
                                    hltText = New HilightTextColor.TEXT_COLOR(sgn.ForeColor, sgn.BackColor, "")
                                Else
                                    ' Otherwise a color pair comes from a HilightTextColor built
                                    ' from the back colors already taken; each choice is added to
                                    ' lstColor so the next sign sees it.
                                    Dim hlt As New HilightTextColor(lstColor.ToArray) '取得标记色彩
                                    ' When Count is zero the palette is rebuilt from an empty
                                    ' array and lstColor is cleared, the seeded warning color
                                    ' included, so assignment starts a new round.
                                    If hlt.Count = 0 Then
                                        hlt = New HilightTextColor(New Color() {}) '已经全部使用完，从新开始一轮
                                        lstColor.Clear()
                                    End If

                                    hltText = hlt.GetTextColor(sgn.Sign)
                                    sgn.ForeColor = hltText.ForeColor
                                    sgn.BackColor = hltText.BackColor

                                    lstColor.Add(hltText.BackColor)
                                End If

                                If lstRec.Count > 0 Then
                                    '标记符号色彩
                                    HighLightImage(imgWorking, hltText, lstRec.ToArray, imgWork2)
                                End If

                                ' Writes the colors used back to the sign object so callers can
                                ' show the same colors beside the text; removing it from
                                ' lstSignAll marks it as handled.
                                sgn.ForeColor = hltText.ForeColor
                                sgn.BackColor = hltText.BackColor
                                lstSignAll.Remove(sgn)
                            Next
                            ' Signs from lstSign that were not highlighted in this call lose any
                            ' automatic color, while UsedColor ones keep theirs.
                            For Each sgn As PatentDocSign In lstSignAll     '其他符号
                                If Not sgn.UsedColor Then      '没有指定使用标记色彩
                                    sgn.SetDefaultColor()
                                End If
                            Next
                        Else
                            Dim hltText As New HilightTextColor.TEXT_COLOR(Color.White, Color.Red, "")

                            HighLightImage(imgWorking, hltText, arec, imgWork2)
                        End If
                    End Using

                    ' Shrinking is for ordinary display; the full-size clone is kept when the
                    ' image is combined with line data, so coordinates stay at the original scale.
                    If blnShrinkDocSize Then    '一般の場合
                        imgTemp = ShrinkImage(imgWorking, DOC_IMAGE_MAX_WIDTH, DOC_IMAGE_MAX_HEIGHT)
                    Else    'ラインデータと合成する場合
                        imgTemp = imgWorking.Clone
                    End If
                End Using
            End Using

            '角度回転
            Select Case ang
                ' Rotation happens last, after marking and shrinking, so sign rectangles are
                ' always applied in unrotated image coordinates; the caller owns and must dispose
                ' the returned bitmap.
                Case IMAGE_ANGLE.Angle90
                    imgTemp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case IMAGE_ANGLE.Angle180
                    imgTemp.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case IMAGE_ANGLE.Angle270
                    imgTemp.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select

            Return imgTemp
        End Function

        ''' <summary>
        ''' Registers rectangles for a sign, replacing overlapping ones: any existing rectangle of
        ''' any sign that IsIntersectRectangle matches against a new one (with the 0.7 argument) is
        ''' removed, entries left empty are dropped, and the new rectangles are appended to the
        ''' entry whose EqualSign matches or to a new entry.
        ''' </summary>
        Public Sub AddSignInfo(strSign As String, ParamArray arecSignArea() As Rectangle)
            Dim lstFigureSignInfoToDelete As New List(Of FigureSignInfo)

            For Each fsi As FigureSignInfo In m_lstFigureSignInfo
                For Each rec As Rectangle In arecSignArea
                    ' FindAll builds a separate list, so removing from SignAreaList inside the
                    ' loop does not disturb the enumeration.
                    Dim lstRectToDelete As List(Of Rectangle) = fsi.SignAreaList.FindAll(Function(x) clsUtil_CW.IsIntersectRectangle(x, rec, 0.7))

                    For Each recToDelete As Rectangle In lstRectToDelete
                        fsi.SignAreaList.Remove(recToDelete)
                    Next
                Next

                If fsi.SignAreaList.Count = 0 Then
                    lstFigureSignInfoToDelete.Add(fsi)
                End If
            Next

            ' Removal waits for a second pass because m_lstFigureSignInfo is being enumerated in
            ' the loop above.
            For Each fsi As FigureSignInfo In lstFigureSignInfoToDelete
                m_lstFigureSignInfo.Remove(fsi)
            Next

            ' Matching here uses EqualSign, while GetImage and SortTip compare Sign with "=".
            Dim fsiSame As FigureSignInfo = m_lstFigureSignInfo.Find(Function(x) x.EqualSign(strSign))

            If fsiSame Is Nothing Then
                m_lstFigureSignInfo.Add(New FigureSignInfo(strSign, arecSignArea))
            Else
                fsiSame.SignAreaList.AddRange(arecSignArea)
            End If
        End Sub

        Public Sub SortTip(lstSgn As List(Of PatentDocSign), fntBase As Font, intImageTop As Integer, intFigNoTextHeight As Integer,
                           reg As TIP_SORT_REGION)
            ' Sizes are the angle-adjusted image scaled by the shrink ratio from SetInit, i.e. the
            ' displayed size; for example, 1200 wide at ratio 0.5 gives wIm 600.
            Dim szImage As Size = ImageSizeByAngle
            Dim wIm As Integer = Math.Ceiling(szImage.Width * m_dblDocShrinkRatio)
            Dim hIm As Integer = Math.Ceiling(szImage.Height * m_dblDocShrinkRatio)

            ' None clears every tip position and leaves the margins and m_reg untouched.
            If reg = TIP_SORT_REGION.None Then
                For Each fsi As FigureSignInfo In m_lstFigureSignInfo
                    fsi.ResetTipPos()
                Next
                Exit Sub
            End If

            Dim xSgnNext As Integer = 0             '的下一个符号所在的坐标X
            Dim ySgnNextNextBase As Integer = 0     '的下一个符号在下一行的坐标Y的起始点
            Dim xSgnImageMax As Integer = 0         '图片データの右枠   图片的最右坐标
            Dim ySgnImageMax As Integer = 0         '图片データの下枠   图片的最下坐标
            Dim xMargin As Integer = 0              '空白部分右枠  整体所需要的右枠空白大小
            Dim intMarginToKeep As Integer = 0      '分类标号显示的区域
            Dim intSignLineHeight = 0               '符号行の高さ   同一行符号的高度
            Dim intImageInnerMargin As Integer = 0  '段落と段落との間のマージン 段落与段落之间的边距
            Dim xTmp As Integer = 0                 '1行の幅の累計 1行整体的宽度

            ' Margins are recomputed from zero on every layout so a margin from a previous side
            ' does not linger.
            m_intTopMargin = 0
            m_intBottomMargin = 0
            m_intLeftMargin = 0
            m_intRightMargin = 0

            ' Tips are measured in bold at m_intTipFontSize using the caller's font family; this
            ' font is disposed after the loop.
            Dim fntTip As New Font(fntBase.FontFamily, m_intTipFontSize, FontStyle.Bold)

            ' The blank band on the chosen side, minus 20 pixels, is the room tips may take inside
            ' the image before any extra margin is needed.
            intMarginToKeep = GetInnerImageMargin(reg) - 20     '取得图片内部空白的距离
            '当高度不足，为了能容纳一行的拽示，所以将上空白提高一行
            ySgnNextNextBase = intImageTop
            ' Top starts at intImageTop with x 0; Bottom starts at the image bottom raised by the
            ' blank band; Right starts at the right edge moved left by the band; Left starts at x
            ' 0 and intImageTop.
            Select Case reg
                Case TIP_SORT_REGION.Bottom
                    ySgnNextNextBase = Math.Ceiling(ImageSizeByAngle.Height * m_dblDocShrinkRatio) + intImageTop - intMarginToKeep
                Case TIP_SORT_REGION.Right
                    xSgnNext = Math.Ceiling(ImageSizeByAngle.Width * m_dblDocShrinkRatio) - intMarginToKeep
            End Select
            ' The starting y is remembered and later subtracted to get the height the tips used.
            intImageInnerMargin = ySgnNextNextBase      '正文文章开始的坐标

            ' Tips are placed in SignNumSortKey order, whatever the order of lstSgn.
            Dim lstFsi As List(Of FigureSignInfo) = FigureSignInfoList.OrderBy(Function(c) New SignNumSortKey(c.Sign)).ToList  '按图面及符号排序

            For i As Integer = 0 To lstFsi.Count - 1    '所有符号
                Dim fsi As FigureSignInfo = lstFsi(i)
                Dim sgn As PatentDocSign = lstSgn.Find(Function(x) x.Sign = fsi.Sign)   '符号相关信息

                ' Signs in the figure but missing from lstSgn get no tip and keep their previous
                ' TipPos.
                If sgn Is Nothing Then Continue For

                Dim sz As Size = GetTipSize(sgn, fntTip)    '取得拽示的大小  
                Dim intTipHeight = sz.Height

                ' ySgnImageMax tracks the lowest tip bottom seen so far.
                ySgnImageMax = Math.Max(ySgnImageMax, ySgnNextNextBase + intTipHeight)  '记录拽示的最下的坐标
                Select Case reg
                    Case TIP_SORT_REGION.Top, TIP_SORT_REGION.Bottom
                        '横排的场合，超过一排计数从0开始
                        If xSgnNext > 0 AndAlso xSgnNext + sz.Width > wIm Then
                            xSgnNext = 0
                            ySgnNextNextBase += intSignLineHeight
                            ySgnImageMax = Math.Max(ySgnImageMax, ySgnNextNextBase + intTipHeight)
                            intSignLineHeight = 0
                        End If
                        '纵坐标校正
                        If intTipHeight > intSignLineHeight Then
                            intSignLineHeight = intTipHeight
                        End If
                        xSgnImageMax = Math.Max(xSgnImageMax, xSgnNext + sz.Width)
                    Case TIP_SORT_REGION.Left, TIP_SORT_REGION.Right
                        ' Vertical columns only need the widest tip as their margin width.
                        xMargin = Math.Max(xMargin, sz.Width)
                End Select

                fsi.TipPos = New Point(xSgnNext, ySgnNextNextBase)     '记录拽示的位置

                Select Case reg
                    Case TIP_SORT_REGION.Top, TIP_SORT_REGION.Bottom
                        '横排的场合，横坐标向右移动
                        xSgnNext += sz.Width
                    Case TIP_SORT_REGION.Left
                        '竖列的场合，纵坐标向下移动
                        ySgnNextNextBase = ySgnImageMax
                    Case TIP_SORT_REGION.Right
                        ySgnNextNextBase = ySgnImageMax
                End Select
            Next

            fntTip.Dispose()

            '特殊数字更新
            Select Case reg
                Case TIP_SORT_REGION.Top, TIP_SORT_REGION.Bottom
                    ' Height used (lowest tip bottom minus starting y) minus the blank band is the
                    ' extra top or bottom margin; for example, tips ending 130 below the start
                    ' with a 100-pixel band need 30.
                    xTmp = ySgnImageMax - intImageInnerMargin - intMarginToKeep   '这个是一个符号不够大的时候先把整体降下来，这样是整体下空白区域的数值
                    If reg = TIP_SORT_REGION.Top Then   '计算后，将空白部分保存下来
                        m_intTopMargin = xTmp
                    Else
                        m_intBottomMargin = xTmp
                    End If
                    ' Rows wider than the displayed image also need a right margin for the
                    ' overflow.
                    If xSgnImageMax > wIm Then      '计算宽度超过图像大小，保存空白部分
                        m_intRightMargin = xSgnImageMax - wIm
                    End If
                Case TIP_SORT_REGION.Left, TIP_SORT_REGION.Right
                    ' The widest tip minus the blank band becomes the side margin; a column
                    ' running below the image also adds a bottom margin.
                    xTmp = xMargin - intMarginToKeep
                    If reg = TIP_SORT_REGION.Left Then   '当左部分需要的空白，比原来的空白大的，要保存下来
                        m_intLeftMargin = xTmp
                    Else
                        m_intRightMargin = xTmp
                    End If
                    If ySgnImageMax > hIm + intImageTop Then
                        m_intBottomMargin = ySgnImageMax - hIm - intImageTop
                    End If
            End Select

            ' A negative result means the tips fit inside the blank band, so margins are clamped
            ' to zero.
            If m_intTopMargin < 0 Then m_intTopMargin = 0
            If m_intBottomMargin < 0 Then m_intBottomMargin = 0
            If m_intLeftMargin < 0 Then m_intLeftMargin = 0
            If m_intRightMargin < 0 Then m_intRightMargin = 0

            m_reg = reg
        End Sub

        ''' <summary>
        ''' Counts the blank rows on the given side of the shrunk, rotated image. The image is
        ''' turned so that side is on top and copied as 24-bit RGB; the row of the first byte below
        ''' 192 is the count. A fully light image returns its full height.
        ''' </summary>
        Public Function GetInnerImageMargin(reg As TIP_SORT_REGION) As Integer
            Dim intStride As Integer
            Dim arrData() As Byte
            Dim hWork As Integer
            Dim szWork As Size
            Dim x As Integer

            Using imgRotate As Bitmap = RotateImageForMeasureMargin(reg)
                szWork = imgRotate.Size

                ' Locking as Format24bppRgb fixes each pixel at three bytes, which the width*3
                ' test below relies on.
                Dim bmpData As BitmapData = imgRotate.LockBits(New Rectangle(Point.Empty, szWork), ImageLockMode.[ReadOnly], PixelFormat.Format24bppRgb)

                intStride = bmpData.Stride
                Dim bytes As Integer = intStride * szWork.Height
                Dim scan0Ptr As IntPtr = bmpData.Scan0
                ReDim arrData(bytes - 1)

                ' Copying the whole locked buffer, stride padding included, lets the bitmap be
                ' unlocked and disposed before scanning.
                Marshal.Copy(scan0Ptr, arrData, 0, bytes)

                imgRotate.UnlockBits(bmpData)
            End Using

            hWork = szWork.Height

            For x = 0 To arrData.Length - 1
                ' Bytes past width*3 in a row are stride padding and are skipped; any single
                ' channel below 192 counts as non-blank. For example, with stride 1200, a first
                ' dark byte at index 6003 gives row 5.
                If x Mod intStride < szWork.Width * 3 AndAlso arrData(x) < 192 Then     '不是白色
                    hWork = x \ intStride
                    Exit For
                End If
            Next

            Return hWork
        End Function

        ''' <summary>
        ''' Builds the bold tip font from the stored name and size in points, with GDI character set
        ''' 128 (Shift-JIS); the caller owns and disposes it.
        ''' </summary>
        Public Function GetTipFont() As Font
            Return New Font(m_strTipFontName, m_intTipFontSize, FontStyle.Bold, GraphicsUnit.Point, 128)
        End Function


        ''' <summary>
        ''' Standard dispose pattern: the Boolean overload does the cleanup, and finalization is
        ''' then suppressed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)

            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Stores the image type, the trimmed number and the temporary file; unless
        ''' blnForConvertOnly is set, it reads the file once to record its size and shrink ratio.
        ''' </summary>
        Private Sub SetInit(imgType As IMAGE_TYPE, strImageNo As String, tmpFile As clsUtil_CW.TempFile, Optional blnForConvertOnly As Boolean = False)
            m_imgType = imgType
            m_strImageNo = Trim(strImageNo)
            m_tmpImage = tmpFile

            If Not blnForConvertOnly Then
                Dim dblRatioW As Double = 1
                Dim dblRatioH As Double = 1

                Try
                    Using img As New Bitmap(m_tmpImage.FileName)
                        m_sizImage = img.Size

                        ' Each oversized dimension gets a ratio from the fixed targets 640 and
                        ' 960; for example, a width of 1280 over the limit gives 640/1280 = 0.5.
                        If img.Width > DOC_IMAGE_MAX_WIDTH Then
                            dblRatioW = 640 / img.Width
                        End If
                        If img.Height > DOC_IMAGE_MAX_HEIGHT Then
                            dblRatioH = 960 / img.Height
                        End If

                        ' The smaller ratio is kept so both dimensions fit; if neither dimension
                        ' is over its limit, m_dblDocShrinkRatio is left as it was.
                        If dblRatioW < 1 OrElse dblRatioH < 1 Then
                            If dblRatioW < dblRatioH Then
                                m_dblDocShrinkRatio = dblRatioW
                            Else
                                m_dblDocShrinkRatio = dblRatioH
                            End If
                        End If
                    End Using
                Catch ex As Exception
                    ' Logs the file name and whether the file exists, then rethrows so the caller
                    ' still sees the failure.
                    clsLog_CW.WriteLog("clsPatStoryCommon_BL.PatentDocImage.SetInit", clsLog_CW.ERR_LEVEL.ERR, "图片读取失败" & vbTab & m_tmpImage.FileName & vbTab & File.Exists(m_tmpImage.FileName))
                    Throw ex
                End Try
            End If
        End Sub

        ''' <summary>
        ''' The tip box places sign and text side by side, the text measured with the 250 argument
        ''' to GetTextSize. Width adds 2 plus DEFAULT_FONT_SIZE; height is the taller part plus
        ''' DEFAULT_FONT_SIZE.
        ''' </summary>
        Private Function GetTipSize(sgn As PatentDocSign, fnt As Font) As Size
            Dim szSign As Size = PatentDocSign.GetTextSize(sgn.Sign, fnt, 0)
            Dim szText As Size = PatentDocSign.GetTextSize(sgn.Text, fnt, 250)
            Dim intWidth As Integer = szSign.Width + szText.Width + 2 + DEFAULT_FONT_SIZE
            Dim intHeight As Integer = Math.Max(szSign.Height, szText.Height) + DEFAULT_FONT_SIZE

            Return New Size(intWidth, intHeight)
        End Function

        ''' <summary>
        ''' Renders the shrunk image at the stored Angle without highlights, then turns it clockwise
        ''' so the measured side ends on top: Bottom 180°, Left 90°, Right 270°, Top unchanged. The
        ''' caller disposes the result.
        ''' </summary>
        Private Function RotateImageForMeasureMargin(reg As TIP_SORT_REGION) As Bitmap
            Dim img As Bitmap = GetImage(Nothing, True, False, Me.Angle, New PatentDocSign() {})

            Select Case reg
                Case TIP_SORT_REGION.Bottom
                    img.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case TIP_SORT_REGION.Left
                    img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case TIP_SORT_REGION.Right
                    img.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select

            Return img
        End Function
    End Class

    ''' <summary>
    ''' Adds a tip position to a sign's rectangle list; it starts at Point.Empty, which ResetTipPos
    ''' restores.
    ''' </summary>
    Public Class FigureSignInfo

        Inherits FigureSignAreas

        Private m_posTip As Point = Point.Empty

        Public Sub New(strSign As String, ParamArray arecSignArea As Rectangle())
            MyBase.New(strSign, arecSignArea)
        End Sub

        Public Property TipPos As Point
            Get
                Return m_posTip
            End Get
            Set(value As Point)
                m_posTip = value
            End Set
        End Property

        Public Sub ResetTipPos()
            m_posTip = Point.Empty
        End Sub
    End Class

    ''' <summary>
    ''' 单位文字解释清报
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UnitTextInfo
        Private m_strUnit As String
        Private m_strValue As String
        Private m_strSample As String       '符号名字

        Public Sub New(strUnit As String, strValue As String, strSample As String)
            m_strUnit = strUnit
            m_strValue = strValue
            m_strSample = strSample
        End Sub

        Public ReadOnly Property Unit As String
            Get
                Return m_strUnit
            End Get
        End Property

        Public ReadOnly Property Value As String
            Get
                Return m_strValue
            End Get
        End Property

        Public ReadOnly Property Sample As String
            Get
                Return m_strSample
            End Get
        End Property

        ''' <summary>
        ''' Passes the value through clsUtil_CW.ConvNarrowChar, strips commas and parses with
        ''' Decimal.TryParse under the current culture; "1,250" gives 1250, and unparsable text
        ''' returns 0, which looks the same as a real zero.
        ''' </summary>
        Public Function GetNumericValue() As Decimal
            Dim num As New Decimal

            Dim strWork As String = clsUtil_CW.ConvNarrowChar(m_strValue)

            strWork = Replace(strWork, ",", "")

            If Decimal.TryParse(strWork, num) Then
                Return num
            End If

            Return 0
        End Function
    End Class

    ''' <summary>
    ''' 检索履历文件管理功能
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class SearchKeyWordHistory

        Private Const DEFAULT_HISTORY_XML As String = "history.xml"

        Private Const KEY_TABLE_NAME As String = "HISTORY"
        Private Const KEY_KEYWORDS As String = "KEYWORDS"

        Private Const KEEP_MAX_COUNT As Integer = 20

        Private m_strXML As String
        Private m_lstKeyWords As New List(Of String)
        Private _AllowBlank As Boolean

        ''' <summary>
        ''' 通过指定的文件名，构建历史记录管理功能
        ''' </summary>
        ''' <param name="strXml">文件名称</param>
        ''' <remarks></remarks>
        Public Sub New(Optional strXml As String = "", Optional blnAllowBlank As Boolean = False)

            ' An empty name falls back to the default file, which is placed under
            ' clsUtil_CW.GetLocalAppPath(""); an absolute strXml replaces that folder, as
            ' Path.Combine does.
            If strXml = "" Then
                strXml = DEFAULT_HISTORY_XML
            End If
            m_strXML = Path.Combine(clsUtil_CW.GetLocalAppPath(""), strXml)
            AllowBlank = blnAllowBlank

            ' Loading runs only after the path and AllowBlank are set.
            LoadHistory()
        End Sub

        Public ReadOnly Property KeyWords As String()
            Get
                ' ToArray returns a new array, so callers cannot change the stored list through
                ' it.
                Return m_lstKeyWords.ToArray
            End Get
        End Property

        Public Property AllowBlank As Boolean
            Get
                Return _AllowBlank
            End Get
            Set(value As Boolean)
                _AllowBlank = value
            End Set
        End Property

    End Class
End Class

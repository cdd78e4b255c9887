' Builds the pictures of a patent drawing that go into a document and lays out the tip labels
' around them. PatentDocImage reads its source file in SetInit to record its size and a shrink
' ratio. AddSignInfo collects the rectangles where each sign appears, and GetImage redraws the
' file with those rectangles highlighted, then shrinks and rotates it. SortTip calls
' GetInnerImageMargin, which renders the picture through GetImage and counts the blank rows on one
' side, to place each tip and to work out the margins the tips need outside the picture. Small
' helper classes hold a tip position, a unit and value string, a keyword history saved to XML, and
' partial-match length settings.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_Common_CW_BL
    Partial Public Class PatentDocImage
        Implements IDisposable
        ''' <summary>
        ''' Gives the side of the picture where SortTip lays out tips. None makes SortTip clear
        ''' every tip position and leave the margins as they were.
        ''' </summary>
        Public Enum TIP_SORT_REGION
            None = 0
            Top = 1
            Bottom = 2
            Left = 3
            Right = 4
        End Enum
        Public Delegate Sub TipFontSizeChangedEventHandler(sender As Object, e As EventArgs)
        '図の種類
        Private m_imgType As IMAGE_TYPE
        '対象ファイル
        Private m_tmpImage As clsUtil_CW.TempFile
        '対象原図名
        Private m_strImageNo As String
        '図のオリジナルサイズ
        Private m_sizImage As Size
        '図の情報をリスト
        'docの中の画像縮小率
        ''' <summary>
        ''' 取得文档中用到的图片
        ''' </summary>
        ''' <param name="lstSign">使用的符号列表</param>
        ''' <param name="blnShrinkDocSize">是否加工文档中的尺寸为指定大小以下</param>
        ''' <param name="blnKeepHilight">是否保留原来的高亮色</param>
        ''' <param name="ang">图像旋转角度</param>
        ''' <returns>符号文字色也作了相应变更的新图片</returns>
        Private Function GetImage(lstSign As List(Of PatentDocSign), blnShrinkDocSize As Boolean, blnKeepHilight As Boolean, ang As IMAGE_ANGLE, asgn As PatentDocSign(), Optional arec As Rectangle() = Nothing) As Bitmap
            '高亮化区域的列表
            Dim lstRect As New List(Of Rectangle)
            Dim lstUsedColor As List(Of Color)
            Dim lstUnusedSign As List(Of PatentDocSign)
            Dim lstUnusedSign1 As List(Of PatentDocSign)
            '此次处理的符号信息
            Dim objFigSign As FigureSignInfo
            '図の前景と背景色
            Dim txtColor As HilightTextColor.TEXT_COLOR
            '文字前景与文字背景
            Dim objHilightColor As HilightTextColor
            Dim intHeight As Integer
            Dim intWidth As Integer
            Dim imgShrink As Bitmap

            ' lstUsedColor collects the back colors already taken and starts with the warning back
            ' color. It is passed to HilightTextColor whenever a new color has to be picked for a
            ' sign.
            lstUsedColor = New List(Of Color)
            lstUnusedSign = New List(Of PatentDocSign)
            lstUnusedSign1 = New List(Of PatentDocSign)

            '文档中用到的符号
            lstUsedColor.Add(PatentDocSign.DEFAULT_BACK_COLOR_WARN)

            '全部符号
            Using bmpImage As Bitmap = New Bitmap(m_tmpImage.FileName)
                intWidth = bmpImage.Width
                intHeight = bmpImage.Height

                ' The source is drawn onto a new bitmap of the same size, so highlights go onto
                ' that copy and not the loaded file. bmpNewImage is the bitmap that is later
                ' shrunk or cloned and returned.
                Using bmpNewImage As New Bitmap(intWidth, intHeight)
                    Using grpNewImage As Graphics = Graphics.FromImage(bmpNewImage)
                        grpNewImage.DrawImage(bmpImage, 0, 0, intWidth, intHeight)
                    End Using

                    ' Without explicit rectangles, the signs to paint are those flagged UsedColor
                    ' plus every sign in asgn, with duplicates dropped. lstUnusedSign1 starts as
                    ' all of lstSign and ends up holding the ones not painted here. asgn must not
                    ' be Nothing on this path, because AddRange is called on it.
                    If arec Is Nothing Then
                        '将指定的标识进行变色
                        If lstSign IsNot Nothing Then
                            lstUnusedSign = lstSign.FindAll(Function(x) x.UsedColor)
                            lstUnusedSign1.AddRange(lstSign)
                            lstUsedColor.AddRange(lstSign.Where(Function(c) c.UsedColor).Select(Function(c) c.BackColor))
                        End If
                        lstUnusedSign.AddRange(asgn)
                        lstUnusedSign = lstUnusedSign.Distinct.ToList
                    End If

                    ' bmpClone is passed to every HighLightImage call and keeps the picture as it
                    ' was before this block drew anything on bmpNewImage.
                    Using bmpClone As Bitmap = CType(bmpNewImage.Clone(), Bitmap)
                        If arec Is Nothing Then
                            '全ての符号について処理を行うと全部を一度に処理すると重複エラーになる場合があるため一つづつ
                            For Each objSign As PatentDocSign In lstUnusedSign
                                '高亮显示的位置
                                lstRect.Clear()
                                'この符号の位置情報を求める
                                For Each objFigSign In m_lstFigureSignInfo.FindAll(Function(x) x.Sign = objSign.Sign)
                                    lstRect.AddRange(objFigSign.SignAreaList)
                                Next
                                ' A sign keeps its own colors when it is flagged UsedColor, or
                                ' when blnKeepHilight is set and its colors are not the default.
                                ' Otherwise a new pair comes from a HilightTextColor built from
                                ' the colors taken so far, and its back color is added to that
                                ' list so the next sign sees it.
                                If objSign.UsedColor OrElse (blnKeepHilight AndAlso Not objSign.IsDefaultColor) Then
                                    txtColor = New HilightTextColor.TEXT_COLOR(objSign.ForeColor, objSign.BackColor, "")
                                Else
                                    'この高亮の色を選択
                                    objHilightColor = New HilightTextColor(lstUsedColor.ToArray)
                                    ' When the palette reports zero entries, it is rebuilt from an
                                    ' empty array and the taken list is cleared, so picking starts
                                    ' over from nothing taken.
                                    If objHilightColor.Count = 0 Then
                                        objHilightColor = New HilightTextColor(New Color() {})
                                        lstUsedColor.Clear()
                                    End If
                                    txtColor = objHilightColor.GetTextColor(objSign.Sign)
                                    objSign.ForeColor = txtColor.ForeColor
                                    objSign.BackColor = txtColor.BackColor
                                    '使用した高亮の色をリストに入れる
                                    lstUsedColor.Add(txtColor.BackColor)
                                End If
                                ' A sign with no recorded rectangles is not drawn, but it still
                                ' gets its colors stored and is removed from lstUnusedSign1.
                                If lstRect.Count > 0 Then HighLightImage(bmpNewImage, txtColor, lstRect.ToArray, bmpClone)
                                objSign.ForeColor = txtColor.ForeColor
                                objSign.BackColor = txtColor.BackColor
                                lstUnusedSign1.Remove(objSign)
                            Next
                            ' Signs passed in but not painted in this call, and not flagged
                            ' UsedColor, are reset to their default colors.
                            For Each objSign As PatentDocSign In lstUnusedSign1
                                If Not objSign.UsedColor Then
                                    objSign.SetDefaultColor()
                                End If
                            Next
                        Else
                            ' With explicit rectangles, the sign lists are ignored and every
                            ' rectangle is drawn white on red.
                            txtColor = New HilightTextColor.TEXT_COLOR(Color.White, Color.Red, "")
                            HighLightImage(bmpNewImage, txtColor, arec, bmpClone)
                        End If
                    End Using
                    ' Shrinking happens before rotation, so DOC_IMAGE_MAX_WIDTH and
                    ' DOC_IMAGE_MAX_HEIGHT limit the unrotated picture. Both branches give a new
                    ' bitmap that the caller owns and must dispose.
                    If blnShrinkDocSize Then
                        '文档中图片容量尺寸缩小
                        imgShrink = ShrinkImage(bmpNewImage, DOC_IMAGE_MAX_WIDTH, DOC_IMAGE_MAX_HEIGHT)
                    Else
                        '原尺寸
                        imgShrink = CType(bmpNewImage.Clone(), Bitmap)
                    End If
                End Using
            End Using
            ' Any other IMAGE_ANGLE value leaves the picture unrotated.
            Select Case ang
                Case IMAGE_ANGLE.Angle90
                    imgShrink.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case IMAGE_ANGLE.Angle180
                    imgShrink.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case IMAGE_ANGLE.Angle270
                    imgShrink.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            Return imgShrink
        End Function

        ''' <summary>
        ''' Existing entries first lose every area that clsUtil_CW.IsIntersectRectangle matches
        ''' against a new rectangle at 0.7, whatever sign they belong to. Entries left with no area
        ''' are dropped in a second loop, because removing items from m_lstFigureSignInfo inside its
        ''' own For Each would throw. The sign is then appended to the entry that EqualSign matches,
        ''' or added as a new entry. Example: "10" is at A, then "12" is added at A', which overlaps
        ''' A; "10" loses A, is left empty and dropped, and "12" is added with A'.
        ''' </summary>
        Public Sub AddSignInfo(strSign As String, ParamArray arecSignArea As Rectangle())
            Dim lstSameAreas As List(Of Rectangle)
            Dim objPrvFigSign As FigureSignInfo
            Dim objCurrentFigSign As FigureSignInfo
            Dim lstDupSign As New List(Of FigureSignInfo)
            Dim objDupedSign As FigureSignInfo
            For Each objCurrentFigSign In m_lstFigureSignInfo
                For Each rectA As Rectangle In arecSignArea
                    lstSameAreas = objCurrentFigSign.SignAreaList.FindAll(Function(x) clsUtil_CW.IsIntersectRectangle(x, rectA, 0.7))
                    For Each sameArea As Rectangle In lstSameAreas
                        objCurrentFigSign.SignAreaList.Remove(sameArea)
                    Next
                Next
                If objCurrentFigSign.SignAreaList.Count = 0 Then
                    lstDupSign.Add(objCurrentFigSign)
                End If
            Next
            For Each objDupedSign In lstDupSign
                m_lstFigureSignInfo.Remove(objDupedSign)
            Next
            objPrvFigSign = m_lstFigureSignInfo.Find(Function(x) x.EqualSign(strSign))
            If objPrvFigSign Is Nothing Then
                'まだ登録していない符号の場合、新規に登録
                m_lstFigureSignInfo.Add(New FigureSignInfo(strSign, arecSignArea))
            Else
                'すで登録している符号なら、追加
                objPrvFigSign.SignAreaList.AddRange(arecSignArea)
            End If

        End Sub
        '図の注釈の位置をソートする
        Public Sub SortTip(lstSgn As List(Of PatentDocSign), fntBase As Font, intImageTop As Integer, intFigNoTextHeight As Integer, reg As TIP_SORT_REGION)
            Dim fntSign As Font
            Dim intBelowSignMargin As Integer
            Dim intImageGroupOuter As Integer
            Dim intImageGroupInner As Integer
            Dim intActualWidth As Integer
            Dim intActualHeight As Integer
            Dim intImageMaxWidth As Integer
            Dim intImageMaxHeigth As Integer
            Dim intImageWidth As Integer
            Dim intImageHeigth As Integer
            Dim intSignOffset As Integer

            ' With None, tip positions are cleared and the method returns early, leaving the
            ' margins and m_reg as the previous call set them.
            If reg = TIP_SORT_REGION.None Then
                For Each figTip In m_lstFigureSignInfo
                    figTip.ResetTipPos()
                Next
                Return
            End If

            intImageGroupOuter = 0
            intImageGroupInner = 0
            intSignOffset = 0
            intImageMaxWidth = 0
            intImageMaxHeigth = 0

            ' Sizes are in document pixels: the angle-adjusted picture size times
            ' m_dblDocShrinkRatio, rounded up.
            With ImageSizeByAngle
                intImageWidth = CInt(Math.Ceiling(.Width * m_dblDocShrinkRatio))
                intImageHeigth = CInt(Math.Ceiling(.Height * m_dblDocShrinkRatio))
            End With
            m_intTopMargin = 0
            m_intBottomMargin = 0
            m_intLeftMargin = 0
            m_intRightMargin = 0
            fntSign = New Font(fntBase.FontFamily, m_intTipFontSize, FontStyle.Bold)
            ' intActualWidth is the number of blank rows along the chosen edge minus 20, which is
            ' how far tips may reach into the picture's own white border before a margin is
            ' needed. For Bottom, the outer start moves to that depth above the bottom edge. For
            ' Right, the inner start moves the same way from the right edge. Top and Left start at
            ' intImageTop with inner 0.
            intActualWidth = GetInnerImageMargin(reg) - 20
            intImageGroupOuter = intImageTop
            Select Case reg
                Case TIP_SORT_REGION.Bottom
                    intImageGroupOuter = CInt(Math.Ceiling(ImageSizeByAngle.Height * m_dblDocShrinkRatio) + intImageTop - intActualWidth)
                Case TIP_SORT_REGION.Right
                    intImageGroupInner = CInt(Math.Ceiling(ImageSizeByAngle.Width * m_dblDocShrinkRatio) - intActualWidth)
            End Select
            ' Keeps the starting outer position so the final margin can be measured from it.
            intBelowSignMargin = intImageGroupOuter

            'No.昇順にセット
            Dim lstSignSorted As List(Of FigureSignInfo) = (From cond In FigureSignInfoList
                                                            Order By New SignNumSortKey(cond.Sign)
                                                            ).ToList
            Dim intRowHeigth As Integer = 0

            ' Tips are placed in ascending sign-number order. A FigureSignInfo with no matching
            ' PatentDocSign in lstSgn is skipped and keeps its previous TipPos. intSignOffset
            ' tracks the furthest outer edge that any tip reaches.
            For no As Integer = 0 To lstSignSorted.Count - 1
                Dim objFigureSign As FigureSignInfo = lstSignSorted(no)
                'で、この符号を探す
                Dim sgn As PatentDocSign = lstSgn.Find(Function(x) x.Sign = objFigureSign.Sign)
                If sgn IsNot Nothing Then
                    Dim sizTip As Size = GetTipSize(sgn, fntSign)
                    Dim intSignHeigth As Integer = sizTip.Height
                    intSignOffset = Math.Max(intSignOffset, intImageGroupOuter + intSignHeigth)

                    Select Case reg
                        Case TIP_SORT_REGION.Top, TIP_SORT_REGION.Bottom
                            '一行以内に収まらない場合、改行
                            If intImageGroupInner > 0 AndAlso intImageGroupInner + sizTip.Width > intImageWidth Then
                                intImageGroupInner = 0
                                intImageGroupOuter += intRowHeigth
                                ' intSignOffset is measured again from the new row's top, so it
                                ' holds the new row's bottom. Example: height 20 from
                                ' outer 100 gives 120; after the wrap outer is 120 and the offset
                                ' 140.
                                intSignOffset = Math.Max(intSignOffset, intImageGroupOuter + intSignHeigth)
                                intRowHeigth = 0
                            End If
                            '符号の高さの最大値を保持
                            If intSignHeigth > intRowHeigth Then intRowHeigth = intSignHeigth
                            ' intImageMaxWidth records the right end of the widest row. A tip
                            ' wider than the picture cannot wrap, because the intImageGroupInner >
                            ' 0 test blocks wrapping an empty row, so it sits alone on its row and
                            ' pushes this value past intImageWidth.
                            intImageMaxWidth = Math.Max(intImageMaxWidth, intImageGroupInner + sizTip.Width)
                        Case TIP_SORT_REGION.Left, TIP_SORT_REGION.Right
                            ' On the Left or Right side tips are stacked, so it is the tip width,
                            ' not its height, that decides how far they stick out.
                            intImageMaxHeigth = Math.Max(intImageMaxHeigth, sizTip.Width)
                    End Select

                    '注釈の位置をセット
                    objFigureSign.TipPos = New Point(intImageGroupInner, intImageGroupOuter)
                    'サインの存在範囲を更新
                    Select Case reg
                        ' Top and Bottom move along the row and skip the stacking step. Left and
                        ' Right fall through, so the next tip starts at the furthest edge reached
                        ' so far. Any other value continues without stacking.
                        Case TIP_SORT_REGION.Top, TIP_SORT_REGION.Bottom
                            intImageGroupInner += sizTip.Width
                            Continue For
                        Case TIP_SORT_REGION.Left
                        Case TIP_SORT_REGION.Right
                        Case Else
                            Continue For
                    End Select
                    intImageGroupOuter = intSignOffset
                End If
            Next

            Select Case reg
                Case TIP_SORT_REGION.Top, TIP_SORT_REGION.Bottom
                    ' Example for Top with intImageTop 0 and 50 blank rows: intActualWidth is 30.
                    ' One row of tips 20 high ends at 20, so 20 - 0 - 30 = -10, which is clamped
                    ' to 0 below and means the tips fit inside the blank border. A row 45 high
                    ' gives a top margin of 15.
                    intActualHeight = intSignOffset - intBelowSignMargin - intActualWidth
                    If reg = TIP_SORT_REGION.Top Then
                        m_intTopMargin = intActualHeight
                    Else
                        m_intBottomMargin = intActualHeight
                    End If
                    If intImageMaxWidth > intImageWidth Then m_intRightMargin = intImageMaxWidth - intImageWidth
                Case TIP_SORT_REGION.Left, TIP_SORT_REGION.Right
                    intActualHeight = intImageMaxHeigth - intActualWidth
                    If reg = TIP_SORT_REGION.Left Then
                        m_intLeftMargin = intActualHeight
                    Else
                        m_intRightMargin = intActualHeight
                    End If
                    ' A stack longer than the scaled picture needs a bottom margin equal to the
                    ' overflow.
                    If intSignOffset - intImageTop > intImageHeigth Then m_intBottomMargin = intSignOffset - intImageTop - intImageHeigth
            End Select
            ' A negative result means the tips fit inside the picture's blank area, so each margin
            ' is clamped to zero.
            If m_intTopMargin < 0 Then m_intTopMargin = 0
            If m_intBottomMargin < 0 Then m_intBottomMargin = 0
            If m_intLeftMargin < 0 Then m_intLeftMargin = 0
            If m_intRightMargin < 0 Then m_intRightMargin = 0
            m_reg = reg
            fntSign.Dispose()
        End Sub
        '図において、符号の存在範囲以外の白い領域のPICTURE内でのマージン
        Public Function GetInnerImageMargin(reg As TIP_SORT_REGION) As Integer
            Dim arrByte() As Byte
            Dim intHeigth As Integer
            Dim intStride As Integer
            Dim lngLen As Integer
            Dim sizBitmap As Size
            Dim bmpDat As BitmapData
            Dim ptrDat As IntPtr
            Dim i As Integer

            'ビットマップデータを取得する
            'イメージをロックする
            Using bmpImage As Bitmap = RotateImageForMeasureMargin(reg)
                sizBitmap = bmpImage.Size
                ' Locking as 24bpp gives three bytes per pixel whatever the file's format. Stride
                ' can be larger than Width*3, because each row is padded to a multiple of four
                ' bytes.
                bmpDat = bmpImage.LockBits(New Rectangle(Point.Empty, sizBitmap), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                'ビットマップデータのスキャンライン幅(バイト数)
                intStride = bmpDat.Stride
                lngLen = intStride * sizBitmap.Height
                'ビットマップデータの格納されているアドレスを取得
                ptrDat = bmpDat.Scan0
                '結果を受け取るバイト配列
                ReDim arrByte(lngLen - 1)
                'ビットマップデータをコピーする
                Marshal.Copy(ptrDat, arrByte, 0, lngLen)
                'イメージのロックを解除する
                bmpImage.UnlockBits(bmpDat)
            End Using

            intHeigth = sizBitmap.Height
            ' Bytes are scanned row by row from the top. Padding bytes past Width*3 are ignored,
            ' and the first color byte below &HC0 marks a pixel that is not light; its row index
            ' is the number of light rows above it. Example: width 10 gives stride 32, and a dark
            ' byte at index 70 is column byte 6 of row 2, so 2 is returned. A picture with no such
            ' byte returns its full height.
            For i = 0 To arrByte.Length - 1
                If (i Mod intStride) < sizBitmap.Width * 3 AndAlso arrByte(i) < &HC0 Then
                    intHeigth = i \ intStride
                    Exit For
                End If
            Next
            Return intHeigth

        End Function
        '図の名前に指定する文字のフォント
        Public Function GetTipFont() As Font
            ' The caller owns the new Font and must dispose it. SortTip measures tips with a bold
            ' font from fntBase's family at the same size, not with this font.
            Return New Font(m_strTipFontName, m_intTipFontSize, FontStyle.Bold, GraphicsUnit.Point, CByte(&H80))
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup is done by the Boolean overload called with True, and finalization is then
            ' suppressed because nothing is left for it to do.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        'クラス変数に初期値をセット
        Private Sub SetInit(imgType As IMAGE_TYPE, strImageNo As String, tmpFile As clsUtil_CW.TempFile, Optional blnForConvertOnly As Boolean = False)
            '処理対象の画像名をセット
            m_imgType = imgType
            ' The image number is trimmed. m_tmpImage is kept, and GetImage reopens its file on
            ' every call.
            m_strImageNo = Trim(strImageNo)

            m_tmpImage = tmpFile

            Dim dblHRatio As Double
            Dim dblVRatio As Double
            Dim intMSOPictType As Integer

            ' With blnForConvertOnly the file is not opened, so m_sizImage and m_dblDocShrinkRatio
            ' keep the values they already had. Otherwise the ratio becomes the smaller of the
            ' width and height ratios, and it is set only when a side goes over its limit.
            ' Example: for a 1280 x 800 file where 1280 exceeds DOC_IMAGE_MAX_WIDTH and 800 is
            ' within DOC_IMAGE_MAX_HEIGHT, the ratios are 640/1280 = 0.5 and 1.0, so the result is
            ' 0.5.
            If Not blnForConvertOnly Then
                'ファイルサイズを調べる
                dblHRatio = 1.0R
                dblVRatio = 1.0R
                intMSOPictType = 0
                Try
                    Using bmpFile As New Bitmap(m_tmpImage.FileName)
                        m_sizImage = bmpFile.Size
                        If bmpFile.Width > DOC_IMAGE_MAX_WIDTH Then dblHRatio = 640.0R / CDbl(bmpFile.Width)
                        If bmpFile.Height > DOC_IMAGE_MAX_HEIGHT Then dblVRatio = 960.0R / CDbl(bmpFile.Height)
                        If dblHRatio < 1.0R OrElse dblVRatio < 1.0R Then
                            If dblHRatio < dblVRatio Then
                                m_dblDocShrinkRatio = dblHRatio
                            Else
                                m_dblDocShrinkRatio = dblVRatio
                            End If
                        End If
                    End Using
                Catch ex As Exception
                    'ファイルを開けません、or 非対応の画像です。
                    clsLog_CW.WriteLog("clsPatStoryCommon_BL.PatentDocImage.SetInit", clsLog_CW.ERR_LEVEL.ERR, "图片读取失败" & vbTab & m_tmpImage.FileName & vbTab & CStr(File.Exists(m_tmpImage.FileName)))
                    ' A failure to open or decode the file is logged with the file name and
                    ' whether the file exists, and the exception is then thrown again to the
                    ' caller.
                    Throw ex
                End Try
            End If
        End Sub
        'フォントサイズや文字列に応じた注釈の大きさを返す
        Private Function GetTipSize(sgn As PatentDocSign, fnt As Font) As Size
            Dim intTotalWidth As Integer
            Dim intTotalHeight As Integer
            Dim sizSign As Size
            Dim sizText As Size
            '符号の大きさを計る
            sizSign = PatentDocSign.GetTextSize(sgn.Sign, fnt, 0)
            sizText = PatentDocSign.GetTextSize(sgn.Text, fnt, 250)
            intTotalWidth = sizSign.Width + sizText.Width + 2 + DEFAULT_FONT_SIZE
            intTotalHeight = Math.Max(sizSign.Height, sizText.Height) + DEFAULT_FONT_SIZE
            Return New Size(intTotalWidth, intTotalHeight)
        End Function
        '図を回転してから返す
        Private Function RotateImageForMeasureMargin(reg As TIP_SORT_REGION) As Bitmap
            ' GetImage with no signs and an empty array draws no highlight, shrinks the picture to
            ' document size and applies the current Angle. The rotation below turns the requested
            ' edge to the top, so GetInnerImageMargin can always scan from the first row: Rotate90
            ' brings up the left edge, Rotate270 the right edge and Rotate180 the bottom. The
            ' caller disposes the result.
            Dim bmpImage As Bitmap
            bmpImage = GetImage(Nothing, True, False, Angle, New PatentDocSign() {}, Nothing)
            Select Case reg
                Case TIP_SORT_REGION.Bottom
                    bmpImage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case TIP_SORT_REGION.Left
                    bmpImage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case TIP_SORT_REGION.Right
                    bmpImage.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            Return bmpImage
        End Function
    End Class
    ''' <summary>
    ''' Adds to the sign rectangles of FigureSignAreas the tip position that SortTip assigns. It is
    ''' Point.Empty until the tip is placed, and again after ResetTipPos.
    ''' </summary>
    Public Class FigureSignInfo
        Inherits FigureSignAreas
        Private m_posTip As Point
        Public Sub New(strSign As String, ParamArray arecSignArea As Rectangle())
            MyBase.New(strSign, arecSignArea)
            m_posTip = Point.Empty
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
    Public Class UnitTextInfo
        Private m_strUnit As String
        Private m_strValue As String
        Private m_strSample As String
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
        Public Function GetNumericValue() As Decimal
            ' The value goes through clsUtil_CW.ConvNarrowChar and loses its commas before
            ' parsing, so "1,250" gives 1250. Anything that Decimal.TryParse rejects under the
            ' current culture gives zero.
            Dim ret As Decimal = Nothing
            '全半角統一
            Dim strValue As String = clsUtil_CW.ConvNarrowChar(m_strValue)
            'カンマを除く
            strValue = Replace(strValue, ",", "")
            If Decimal.TryParse(strValue, ret) Then Return ret Else Return Decimal.Zero
        End Function
    End Class
    ''' <summary>
    ''' Keeps up to KEEP_MAX_COUNT recent search keywords, newest first, in a DataSet XML file under
    ''' the local app path. Every added entry is written out at once.
    ''' </summary>
    Public Class SearchKeyWordHistory
        Private Const DEFAULT_HISTORY_XML As String = "history.xml"
        Private Const KEY_TABLE_NAME As String = "HISTORY"
        Private Const KEY_KEYWORDS As String = "KEYWORDS"
        Private Const KEEP_MAX_COUNT As Integer = 20
        Private m_strXML As String
        Private m_lstKeyWords As New List(Of String)
        Public Sub New(Optional strXml As String = "", Optional blnAllowBlank As Boolean = False)
            Dim blnBeforeAllowBlank As Boolean
            AllowBlank = blnBeforeAllowBlank
            ' An empty name falls back to history.xml, combined with the local app path.
            ' AllowBlank is set before LoadHistory runs.
            If strXml = "" Then strXml = DEFAULT_HISTORY_XML
            '設定ファイル相対パス
            m_strXML = Path.Combine(clsUtil_CW.GetLocalAppPath(""), strXml)
            AllowBlank = blnAllowBlank
            LoadHistory()
        End Sub
        Public ReadOnly Property KeyWords As String()
            Get
                Return m_lstKeyWords.ToArray
            End Get
        End Property
        Public Property AllowBlank As Boolean
        Public Sub LoadHistory()
            Dim dsSearchHistory As DataSet
            Dim tblXML As DataTable
            ' A missing file leaves the list unchanged. The list is cleared only when reading
            ' starts, and any read error is ignored, leaving whatever rows were added before it.
            ' Rows are read in file order, which is newest first.
            If Not File.Exists(m_strXML) Then Return
            Try
                m_lstKeyWords.Clear()
                dsSearchHistory = New DataSet()
                dsSearchHistory.ReadXml(m_strXML, XmlReadMode.ReadSchema)
                tblXML = dsSearchHistory.Tables(KEY_TABLE_NAME)
                For i = 0 To tblXML.Rows.Count - 1
                    m_lstKeyWords.Add("" & tblXML.Rows(i)(KEY_KEYWORDS))
                Next
            Catch ex As Exception
            End Try
        End Sub
        Public Sub AddHistory(strKeyWords As String)
            If Not AllowBlank AndAlso strKeyWords = "" Then Return
            ' Entries that normalize to the same pattern as the new keywords are removed, so the
            ' keywords appear only once and move to the front. Runs of whitespace become one line
            ' feed, so "a  b" and "a" & vbTab & "b" count as the same entry.
            Dim lstSame As List(Of String) = m_lstKeyWords.FindAll(Function(x) GetKeyWordPtn(x) = GetKeyWordPtn(strKeyWords))
            For Each strSame As String In lstSame
                m_lstKeyWords.Remove(strSame)
            Next

            '新しい検索キーをリストの先頭に追加する
            m_lstKeyWords.Insert(0, strKeyWords)
            '履歴をXMLに換える
            SaveHistoryTable()
        End Sub
        Private Function GetKeyWordPtn(strKeyWords As String) As String
            Dim strFarwordPtn As String
            Dim strFarWords() As String
            ' The "" & prefix turns a Nothing result into an empty string before Regex.Replace.
            strFarwordPtn = Regex.Replace("" & clsUtil_CW.TrimMultiLine(strKeyWords), "\s+", vbLf)
            strFarWords = Split(strFarwordPtn, vbLf)
            Return Join(strFarWords, vbLf)
        End Function
        Private Sub SaveHistoryTable()
            Dim dstSave As New DataSet()
            Dim tblSave As DataTable
            '保持する履歴数を超える分を削除する
            KeepHistory()
            '履歴テーブルを作成
            tblSave = New DataTable
            tblSave.TableName = KEY_TABLE_NAME
            tblSave.Columns.Add(KEY_KEYWORDS, GetType(String))
            tblSave.AcceptChanges()
            '履歴を一行ずつセット
            For Each str As String In m_lstKeyWords
                tblSave.Rows.Add(New Object() {str})
            Next
            dstSave.Merge(tblSave)
            '履歴をXMLに換える
            dstSave.WriteXml(m_strXML, XmlWriteMode.WriteSchema)
        End Sub
        Private Sub KeepHistory()
            '保持最大数より多く時は、削除する
            For i As Integer = m_lstKeyWords.Count - 1 To KEEP_MAX_COUNT Step -1
                m_lstKeyWords.RemoveAt(i)
            Next
        End Sub
    End Class

    Partial Public Class PartialMatchPara
        ''' <summary>
        ''' Length limits for the partial-match settings held in the fields below.
        ''' </summary>
        Private Const DEFAULT_LENGTH As Integer = 1
        Private Const MAX_LENGTH As Integer = 10
        Private m_blnReqUnmatchWordLength As Boolean
        Private m_intAllowUnmatchTopWordLength As Integer
        Private m_intAllowUnmatchEndWordLength As Integer
    End Class
End Class

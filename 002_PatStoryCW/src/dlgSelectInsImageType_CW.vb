''' <summary>
''' Lets the user choose black-and-white or grayscale rendering for a loaded image, set the cut-off
''' level used in black-and-white mode, rotate it, zoom the preview and crop it by dragging a
''' rectangle, with undo. The constructor only copies the settings of the passed LoadImageInfo into
''' the controls; the Shown handler calls SetInit, which loads the bitmaps, and every later change
''' ends in SetPicImage, which rebuilds the preview from GetResultImage. Cropping runs through the
''' picImage mouse and paint events: the paint handler converts the selection to original-bitmap
''' pixels and queues TrimImage. m_blnSetForm stays True from construction until SetInit finishes,
''' and handlers that change controls themselves raise it again so that the events those changes
''' fire are ignored. The caller reads the outcome through EditImage, ResultBaseImage, FormatType
''' and Trimmed.
''' </summary>
Public Class dlgSelectInsImageType_CW

#Region "Constants"
    ''' <summary>
    ''' Maximum of the level track bar, so a level is a percentage: a value of 50 shows as 50%.
    ''' </summary>
    Private Const SHOW_RATIO_100PERCENT = 100
    ''' <summary>
    ''' Tooltip put on the preview only while crop selection is armed, through the AllowClipImage
    ''' setter.
    ''' </summary>
    Private Const TIP_CLIP_IMAGE As String = "用鼠标拖拽方式选择要剪切的部分"

#End Region

#Region "Private m Variable"

    '==============================================================================
    ' メンバー変数宣言
    '==============================================================================
    Private m_liiOrg As clsPatStoryCW_BL.LoadImageInfo
    ''' <summary>
    ''' Working copy of the image settings, made in SetInit; rotation, format and cut-off are
    ''' applied to it, and each crop replaces its TempFile.
    ''' </summary>
    Private m_imgEdit As clsPatStory_DocCommon_CW.ImageInfo = Nothing
    ''' <summary>
    ''' Full uncropped bitmap loaded from the base temp file; every crop rectangle is in its pixel
    ''' coordinates and every crop is cut from it, which is what lets undo rebuild any earlier
    ''' state.
    ''' </summary>
    Private m_bmpBaseOrg As Bitmap = Nothing
    ''' <summary>
    ''' Current crop, or a clone of the original while uncropped; CreateTrimmedImage disposes the
    ''' old one before replacing it.
    ''' </summary>
    Private m_bmpBaseEdit As Bitmap = Nothing
    ''' <summary>
    ''' When True, the constructor hides the crop controls and removes the crop and undo menu items.
    ''' </summary>
    Private m_blnChangeFormatOnly As Boolean
    ''' <summary>
    ''' Last applied level: taken from the image's CutOff, written back from the track bar after
    ''' each preview rebuild, restored to the bar by SettrbRatio and compared in MouseUp to decide
    ''' whether a redraw is needed.
    ''' </summary>
    Private m_intLevel As Integer = 50
    ''' <summary>
    ''' While True, value-change and Resize handlers return at once; it starts True so that events
    ''' raised while the constructor and SetInit fill the controls are ignored.
    ''' </summary>
    Private m_blnSetForm As Boolean = True
    ''' <summary>
    ''' True while the left button holds the level bar in black-and-white mode, so ValueChanged
    ''' waits for MouseUp instead of rebuilding the preview on every step.
    ''' </summary>
    Private m_blntrbMouseDown As Boolean
    ''' <summary>
    ''' Zoom percentage; 0 means fit to the panel, any other value scales the preview and lets the
    ''' panel scroll.
    ''' </summary>
    Private m_intImageRatio As Integer = 0
    ''' <summary>
    ''' Crop rectangles in m_bmpBaseOrg coordinates, the last one being the current crop; an empty
    ''' list means uncropped and drives Trimmed and the undo buttons.
    ''' </summary>
    Private m_lstTrimAreaHistory As New List(Of Rectangle)
    Private m_blnAllowClipImage As Boolean = False
    Private m_blnImgDragging As Boolean = False
    ''' <summary>
    ''' Set only by MouseUp around a synchronous Refresh, telling the paint handler to commit the
    ''' selection instead of drawing it.
    ''' </summary>
    Private m_blnreqClipImage As Boolean = False
    ''' <summary>
    ''' Start and end of the selection in picImage client coordinates; Point.Empty means no
    ''' selection is in progress.
    ''' </summary>
    Private m_posImgSelStart As Point = Point.Empty
    Private m_posImgSelEnd As Point = Point.Empty
    ''' <summary>
    ''' Crop area passed from the paint handler to TrimImage, which resets it to Empty afterwards.
    ''' </summary>
    Private m_recTrimArea As Rectangle = Rectangle.Empty
    ''' <summary>
    ''' Result of the BeginInvoke call that queues TrimImage.
    ''' </summary>
    Private m_sncTrim As IAsyncResult
    ''' <summary>
    ''' Crop cursor and its icon, created on the first mouse move while cropping is armed, then
    ''' reused and disposed with the form.
    ''' </summary>
    Private m_icoClip As Icon = Nothing
    Private m_curClip As Cursor = Nothing



    'スクロール座標
    Private m_posScroll As Point = Point.Empty

#End Region

#Region "Public Method"

    ''' <summary>
    ''' Fills the controls from lii; the bitmaps are not loaded until SetInit runs on Shown.
    ''' </summary>
    Public Sub New(ByVal lii As clsPatStoryCW_BL.LoadImageInfo, Optional ByVal blnChangeFormatOnly As Boolean = False)

        MyBase.New()

        'コントロール初期化
        Me.InitializeComponent()

        'リソースの設定
        Me.tip.SetToolTip(Me.cmdOK, "把选择的内容显示在前界面上并关闭此界面。")
        Me.tip.SetToolTip(Me.cmdCancel, "关闭该窗口。")

        ' The zoom menu items are wired to cmiSetImageZoom_Ratio_Click, and the checks and combo
        ' start at the field value 0, the fit-to-panel mode.
        clsPatStoryCW_BL.SetImageZoomMenu(Me.cmiSetImageZoom, AddressOf Me.cmiSetImageZoom_Ratio_Click)
        clsPatStoryCW_BL.SetImageZoomMenuChecked(Me.cmiSetImageZoom, Me.m_intImageRatio)
        clsPatStoryCW_BL.SetImageZoomCombo(Me.cboZoom, Me.m_intImageRatio)

        ' Must come before the level is assigned from CutOff, since a TrackBar throws when Value
        ' exceeds Maximum.
        Me.trbLevel.Maximum = SHOW_RATIO_100PERCENT

        Me.m_blnChangeFormatOnly = blnChangeFormatOnly

        ' Convert-only mode hides the crop group and moves the two groups below it up by the gap
        ' between the crop group and the format group; with the crop group at Y=10 and the format
        ' group at Y=90, both rise 80 and the level group also grows 80 taller.
        If Me.m_blnChangeFormatOnly Then
            '変換のみの場合

            Dim diffY As Integer = gbxBWOrGray.Location.Y - gbxTrim.Location.Y

            '剪切系コントロールを不可視に
            gbxTrim.Visible = False

            'グループボックスの座標を調整
            gbxBWOrGray.Location = New Point(gbxBWOrGray.Location.X, gbxBWOrGray.Location.Y - diffY)
            gbxLevel.Location = New Point(gbxLevel.Location.X, gbxLevel.Location.Y - diffY)
            gbxLevel.Height += diffY

            Me.cmn.Items.Remove(Me.cmisepTrimImage)
            Me.cmn.Items.Remove(Me.cmiTrimImage)
            Me.cmn.Items.Remove(Me.cmiUndo)

        End If

        '読み込んだ設定情報を取得

        Me.m_liiOrg = lii
        ' Checking a radio button here raises CheckedChanged, which returns at once because
        ' m_blnSetForm is still True.
        Dim imgOrg As clsPatStory_DocCommon_CW.ImageInfo = Me.m_liiOrg.Image

        '画像処理方式
        If imgOrg.FormatType = clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Binary Then
            Me.rdoBlackWhite.Checked = True
        Else
            Me.rdoGrayScale.Checked = True
        End If

        ' The ValueChanged this raises is ignored for the same reason.
        Me.m_intLevel = imgOrg.CutOff
        Me.trbLevel.Value = Me.m_intLevel

        'ファイル名
        Me.lblFileName.Text = Me.m_liiOrg.GetEllipsisDisplayName(Me.lblFileName.Width, Me.lblFileName.Font, True)

        Me.SetLevelEnabled()

    End Sub


    ''' <summary>
    ''' True once at least one crop has been taken and not undone.
    ''' </summary>
    Public ReadOnly Property Trimmed As Boolean
        Get
            Return (Me.m_lstTrimAreaHistory.Count > 0)
        End Get
    End Property

    ''' <summary>
    ''' Builds a new LoadImageInfo on each read from the current cropped bitmap, the original info
    ''' and the edited settings.
    ''' </summary>
    Public ReadOnly Property EditImage As clsPatStoryCW_BL.LoadImageInfo
        Get
            Return New clsPatStoryCW_BL.LoadImageInfo(Me.m_bmpBaseEdit, Me.m_liiOrg, Me.m_imgEdit)
        End Get
    End Property

    ''' <summary>
    ''' Returns the bitmap object the dialog holds, which the Disposed handler disposes.
    ''' </summary>
    Public ReadOnly Property ResultBaseImage As Bitmap
        Get
            Return Me.m_bmpBaseEdit
        End Get
    End Property

    ''' <summary>
    ''' Read from the radio buttons rather than from m_imgEdit.
    ''' </summary>
    Public ReadOnly Property FormatType As clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE
        Get
            If Me.rdoBlackWhite.Checked Then
                Return clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Binary
            Else
                Return clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.GrayScale
            End If
        End Get
    End Property

#End Region

#Region "Private Property"
    ''' <summary>
    ''' Arming or disarming crop mode also sets or clears the preview tooltip.
    ''' </summary>
    Private Property AllowClipImage As Boolean
        Get
            Return Me.m_blnAllowClipImage
        End Get
        Set(ByVal value As Boolean)
            Me.m_blnAllowClipImage = value
            If Me.m_blnAllowClipImage Then
                Me.tip.SetToolTip(Me.picImage, TIP_CLIP_IMAGE)
            Else
                Me.tip.SetToolTip(Me.picImage, "")
            End If
        End Set
    End Property

#End Region

#Region "Dialog Event"
    ''' <summary>
    ''' Loading happens on Shown rather than in the constructor, so the form and its wait label are
    ''' already visible while the bitmaps load.
    ''' </summary>
    Private Sub dlgSelectImageType_Shown( _
                    ByVal sender As Object _
                    , ByVal e As System.EventArgs) _
            Handles Me.Shown

        '初期表示時処理
        Try

            'Initialize画面

            SetInit()

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.dlgSelectImageType_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only in fit mode and after initialisation, re-fits the picture box to the panel minus a
    ''' 3-pixel margin, keeping the aspect ratio through GetShrinkSize; zoomed mode uses AutoSize
    ''' and needs no refit.
    ''' </summary>
    Private Sub dlgSelectImageType_Resize( _
                            ByVal sender As Object _
                            , ByVal e As System.EventArgs) _
                    Handles Me.Resize
        Try

            If Me.m_blnSetForm Then Exit Sub

            If Me.WindowState = FormWindowState.Minimized Then Exit Sub

            If Me.m_intImageRatio <> 0 Then Exit Sub

            Dim bmpResult As Bitmap = TryCast(Me.picImage.Image, Bitmap)

            If bmpResult IsNot Nothing Then
                Dim szShrink As Size = clsPatStory_Common_CW_BL.GetShrinkSize(bmpResult.Size, Me.pnlImage.Width - 3, Me.pnlImage.Height - 3)
                Me.picImage.Size = szShrink
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.dlgSelectImageType_Resize", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Releases the bitmaps, the preview image, the cursor and the icon.
    ''' </summary>
    Private Sub dlgSelectImageType_Disposed( _
        ByVal sender As Object _
        , ByVal e As System.EventArgs) _
    Handles Me.Disposed

        If Me.m_bmpBaseOrg IsNot Nothing Then
            Me.m_bmpBaseOrg.Dispose()
        End If
        If Me.m_bmpBaseEdit IsNot Nothing Then
            Me.m_bmpBaseEdit.Dispose()
        End If
        If Me.picImage.Image IsNot Nothing Then
            Me.picImage.Image.Dispose()
        End If
        If Me.m_curClip IsNot Nothing Then
            Me.m_curClip.Dispose()
        End If
        If Me.m_icoClip IsNot Nothing Then
            Me.m_icoClip.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Both radios raise this on a switch, one unchecking and one checking; the unchecking call
    ''' returns early, so the rebuild runs once.
    ''' </summary>
    Private Sub rdo_CheckedChanged( _
            ByVal sender As Object _
          , ByVal e As System.EventArgs) _
    Handles rdoGrayScale.CheckedChanged _
          , rdoBlackWhite.CheckedChanged

        ' Saved so that Finally restores whatever state the caller had, not just False.
        Dim blnOrgSetForm As Boolean = Me.m_blnSetForm

        Try
            If Me.m_blnSetForm Then Exit Sub

            Me.m_blnSetForm = True

            Dim rdo As RadioButton = DirectCast(sender, RadioButton)

            If Not rdo.Checked Then Exit Sub

            Me.SetLevelEnabled()
            ' Resets the bar to the last applied level while the guard is raised, so its
            ' ValueChanged does not trigger a second rebuild.
            Me.SettrbRatio()

            Me.SetPicImage(True)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.rdo_CheckedChanged", ex)
        Finally
            Me.m_blnSetForm = blnOrgSetForm
        End Try
    End Sub

    ''' <summary>
    ''' Marks a mouse drag only in black-and-white mode, the only mode in which the level group is
    ''' enabled.
    ''' </summary>
    Private Sub trbRatio_MouseDown( _
            ByVal sender As Object _
          , ByVal e As MouseEventArgs) _
    Handles trbLevel.MouseDown

        '画面データ設定
        Try

            '濃度調節を行うチェックボックスがOFFの場合
            If Me.rdoBlackWhite.Checked = False Then
                Exit Sub
            End If

            Me.m_blntrbMouseDown = True

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.trbRatio_MouseDown", ex)
        End Try
    End Sub

    Private Sub trbRatio_MouseUp( _
            ByVal sender As Object _
          , ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles trbLevel.MouseUp

        'トラックバーのマウスアップ
        Try

            '濃度調節を行うチェックボックスがOFFの場合
            If Me.rdoBlackWhite.Checked = False Then Exit Sub

            ' The bar is compared with m_intLevel, the last applied level, and the preview is
            ' rebuilt only if it moved; SetPicImage then stores the new level.
            Me.m_blntrbMouseDown = False
            Dim intOrgLevel As Integer = Me.m_intLevel
            If Me.trbLevel.Value <> intOrgLevel Then
                Me.SetPicImage(True)
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.trbRatio_MouseUp", ex)
        End Try

    End Sub


    ''' <summary>
    ''' The percentage label is always updated, but keyboard or wheel changes rebuild the preview on
    ''' each step while mouse drags wait for MouseUp.
    ''' </summary>
    Private Sub trbRatio_ValueChanged( _
            ByVal sender As Object _
          , ByVal e As System.EventArgs) _
    Handles trbLevel.ValueChanged
        'トラックバーの値が変更された時
        Try

            If Me.m_blnSetForm Then Exit Sub


            'Setレベルラベル
            Me.SetlblRatio()

            If Me.rdoBlackWhite.Checked = False Then
                Exit Sub
            End If

            If Me.m_blntrbMouseDown = True Then
                Exit Sub
            End If

            Dim imgOrg As clsPatStory_DocCommon_CW.ImageInfo = Me.m_imgEdit

            ' GetResultImage assigns CutOff from the bar again during SetPicImage.
            imgOrg.CutOff = Me.trbLevel.Value

            '画面セットイメージ　　　
            Me.SetPicImage(True)
        Catch ex As Exception

            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.trbRatio_ValueChanged", ex)

        End Try
    End Sub

    Private Sub pnlImage_MouseDown( _
            ByVal sender As Object _
          , ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles pnlImage.MouseDown, picImage.MouseDown
        Try
            ' Any click on the panel or the picture gives the panel focus.
            Me.pnlImage.Focus()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.pnlImage_MouseDown", ex)
        End Try
    End Sub

    Private Sub cmdRotRight_Click( _
       ByVal sender As Object _
     , ByVal e As System.EventArgs) _
    Handles cmdRotRight.Click, cmiRotRight.Click

        '水平に右回転
        Try

            ' Rotation changes only the display angle of m_imgEdit, not the base bitmap, so crop
            ' rectangles stay in unrotated coordinates.
            Me.RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate90)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cmdRotRight_Click", ex)
        End Try

    End Sub

    Private Sub cmdRotLeft_Click( _
        ByVal sender As Object _
      , ByVal e As System.EventArgs) _
    Handles cmdRotLeft.Click, cmiRotLeft.Click

        '水平に左回転
        Try

            Me.RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate270)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cmdRotLeft_Click", ex)
        End Try

    End Sub

    Private Sub cmdRot180_Click( _
        ByVal sender As Object _
      , ByVal e As System.EventArgs) _
    Handles cmdRot180.Click, cmiRot180.Click

        '180度回転
        Try

            Me.RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate180)

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cmdRot180_Click", ex)
        End Try

    End Sub


    Private Sub cboZoom_SelectedValueChanged( _
            ByVal sender As Object _
          , ByVal e As System.EventArgs) _
    Handles cboZoom.SelectedValueChanged

        '表示倍率の変更
        Try

            ' Skipped while ZoomImage sets the combo itself.
            If Me.m_blnSetForm Then Exit Sub

            Me.ZoomImage(CInt(Me.cboZoom.SelectedValue))
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cboZoom_SelectedValueChanged", ex)
        End Try
    End Sub

    Private Sub cmdTrimImage_Click( _
            ByVal sender As Object _
          , ByVal e As System.EventArgs) _
    Handles cmdTrimImage.Click, cmiTrimImage.Click

        'クロッピング開始
        Try

            ' Only arms cropping; the selection starts with the next left press on the picture.
            Me.AllowClipImage = True

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cmdTrimImage_Click", ex)
        End Try

    End Sub

    Private Sub cmdUndo_Click(ByVal sender As System.Object _
                            , ByVal e As System.EventArgs) _
                    Handles cmdUndo.Click, cmiUndo.Click
        '戻るボタン押された時
        Try

            ' With two or more rectangles, the image is recut from the one before last and the
            ' last is removed; for history A, B, C the image returns to B and the list becomes A,
            ' B. With one, the full original is restored and the list is cleared.
            If Me.m_lstTrimAreaHistory.Count > 1 Then
                Me.CreateTrimmedImage(Me.m_lstTrimAreaHistory(Me.m_lstTrimAreaHistory.Count - 2))
                Me.m_lstTrimAreaHistory.RemoveAt(Me.m_lstTrimAreaHistory.Count - 1)
            Else
                Me.CreateTrimmedImage()
                Me.m_lstTrimAreaHistory.Clear()
            End If
            Me.SetcmdUndoEnabled()

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cmdUndo_Click", ex)
        End Try

    End Sub

    Private Sub cmiSetImageZoom_Ratio_Click( _
            ByVal sender As Object _
          , ByVal e As System.EventArgs)
        'コンテキストメニュー：表示倍率の変更
        Try

            ' The menu item's Value holds the zoom percentage.
            Dim cmi As PatStoryCommon.ExToolStripMenuItem = DirectCast(sender, PatStoryCommon.ExToolStripMenuItem)
            Me.ZoomImage(CInt(cmi.Value))

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.cmiSetImageZoom_Ratio_Click", ex)
        End Try

    End Sub

    Private Sub picImage_MouseDown( ByVal sender As Object _
                                  , ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles picImage.MouseDown
        'クロッピング範囲の選択
        Try
            ' A left press while armed starts a selection at the pointer; any other button cancels
            ' crop mode.
            If e.Button = MouseButtons.Left Then
                If Me.AllowClipImage Then
                    Me.m_blnImgDragging = True
                    Me.m_posImgSelStart = Me.picImage.PointToClient(Control.MousePosition)
                    Me.picImage.Invalidate()
                End If
            Else
                Me.InitClipImagePara()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.picImage_MouseDown", ex)
        End Try
    End Sub

    Private Sub picImage_MouseLeave( _
            ByVal sender As Object _
          , ByVal e As System.EventArgs) _
    Handles picImage.MouseLeave

        'カーソルを元に戻す
        Try
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.picImage_MouseLeave", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the crop cursor while armed and, during a drag, keeps the pointer over the picture and
    ''' inside the visible panel, scrolling the panel when the pointer goes past its edge over the
    ''' picture.
    ''' </summary>
    Private Sub picImage_MouseMove( _
            ByVal sender As Object _
    , ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles picImage.MouseMove


        'クロッピング範囲の選択像(カーソル)

        Dim diffX As Integer = 0
        Dim diffY As Integer = 0
        Dim diffScrollX As Integer = 0
        Dim diffScrollY As Integer = 0

        Try
            'カーソルを設定
            If Me.AllowClipImage Then
                If Me.m_curClip Is Nothing Then
                    Me.m_icoClip = My.Resources.clip_image
                    Me.m_curClip = New Cursor(Me.m_icoClip.Handle)
                End If
                Me.Cursor = Me.m_curClip
            Else
                Me.Cursor = Cursors.Default
            End If

            If Me.m_blnImgDragging = False _
                OrElse Me.m_posImgSelStart = Point.Empty Then
                Exit Sub
            End If

            ' Pointer in panel client coordinates, the same space as picImage.Location, which
            ' turns negative as the panel scrolls.
            Dim posCur As Point = Me.pnlImage.PointToClient(Cursor.Position)

            'X方向にスクロールが不要な場合
            If (posCur.X >= Me.picImage.Location.X AndAlso posCur.X <= Me.picImage.Location.X + Me.picImage.Width) _
                AndAlso 0 <= posCur.X AndAlso posCur.X <= Me.pnlImage.ClientSize.Width Then
                GoTo SKIP_SCROLLX
            End If

            ' Over the picture but past a panel edge, the overshoot both pulls the pointer back
            ' and scrolls the panel; with a client width of 400 and the pointer at X=430, diffX is
            ' 30, so the pointer moves 30 left and the view scrolls 30 right.
            If posCur.X >= Me.picImage.Location.X AndAlso posCur.X <= Me.picImage.Location.X + Me.picImage.Width Then
                If posCur.X < 0 Then
                    diffX = posCur.X
                Else
                    diffX = posCur.X - Me.pnlImage.ClientSize.Width
                End If

                diffScrollX = diffX

            Else
                ' Beside the picture, the pointer is only pulled back to its edge, with no
                ' scrolling.
                If posCur.X < Me.picImage.Location.X Then
                    diffX = posCur.X - Me.picImage.Location.X
                Else
                    diffX = posCur.X - (Me.picImage.Location.X + Me.picImage.Width)
                End If
            End If

SKIP_SCROLLX:

            'Y方向にスクロールが不要な場合
            If (posCur.Y >= Me.picImage.Location.Y AndAlso posCur.Y <= Me.picImage.Location.Y + Me.picImage.Height) _
                AndAlso 0 <= posCur.Y AndAlso posCur.Y <= Me.pnlImage.ClientSize.Height Then
                GoTo SKIP_SCROLLY
            End If

            If posCur.Y >= Me.picImage.Location.Y AndAlso posCur.Y <= Me.picImage.Location.Y + Me.picImage.Height Then
                If posCur.Y < 0 Then
                    diffY = posCur.Y
                Else
                    diffY = posCur.Y - Me.pnlImage.ClientSize.Height
                End If

                diffScrollY = diffY

            Else
                If posCur.Y < Me.picImage.Location.Y Then
                    diffY = posCur.Y - Me.picImage.Location.Y
                Else
                    diffY = posCur.Y - (Me.picImage.Location.Y + Me.picImage.Height)
                End If
            End If

SKIP_SCROLLY:

            If diffX <> 0 OrElse diffY <> 0 Then
                Cursor.Position = New Point(Cursor.Position.X - diffX, Cursor.Position.Y - diffY)
                If diffScrollX <> 0 OrElse diffScrollY <> 0 Then
                    ' AutoScrollPosition reads as negative but is set with positive values, so it
                    ' is negated before adding; a reading of -100 with a scroll step of 30 sets
                    ' 130.
                    Me.pnlImage.AutoScrollPosition = New Point(0 - Me.pnlImage.AutoScrollPosition.X + diffScrollX, 0 - Me.pnlImage.AutoScrollPosition.Y + diffScrollY)
                End If
            End If

            ' Repaints so the selection rectangle follows the pointer.
            Me.picImage.Invalidate()


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.picImage_MouseMove", ex)
        End Try

    End Sub

    Private Sub picImage_MouseUp( _
            ByVal sender As Object _
          , ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles picImage.MouseUp
        'クロッピング範囲の選択の決定
        Try
            ' Refresh paints synchronously, so the paint handler sees the flag together with the
            ' live selection and commits the crop; the state is reset afterwards either way.
            Me.m_blnreqClipImage = True
            Me.picImage.Refresh()
            Me.m_blnImgDragging = False
            Me.m_blnreqClipImage = False
            Me.m_posImgSelStart = Point.Empty
            Me.m_posImgSelEnd = Point.Empty
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.picImage_MouseUp", ex)
        End Try
    End Sub

    Private Sub picImage_Paint( _
        ByVal sender As Object _
      , ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles picImage.Paint

        'クロッピング範囲の選択の表示
        Try

            ' Draws only during a drag that has a start point.
            If (Not Me.m_blnImgDragging) Or Me.m_posImgSelStart = Point.Empty Then
                Return
            End If

            Me.m_posImgSelEnd = Me.picImage.PointToClient(Control.MousePosition)

            ' Normalised, so dragging in any direction gives a positive size.
            Dim rectSel As Rectangle = New Rectangle(Math.Min(Me.m_posImgSelStart.X, Me.m_posImgSelEnd.X) _
                                                     , Math.Min(Me.m_posImgSelStart.Y, Me.m_posImgSelEnd.Y) _
                                                     , Math.Abs(Me.m_posImgSelStart.X - Me.m_posImgSelEnd.X) _
                                                     , Math.Abs(Me.m_posImgSelStart.Y - Me.m_posImgSelEnd.Y))

            ' A selection with no width or height draws nothing and, on release, crops nothing.
            If (rectSel.Width <= 0) OrElse (rectSel.Height <= 0) Then
                Return
            End If

            If Me.m_blnreqClipImage = True Then
                '合同図面範囲を解除
                Me.m_blnImgDragging = False
                Me.m_blnreqClipImage = False
                Me.m_posImgSelStart = Point.Empty
                Me.m_posImgSelEnd = Point.Empty

                'Rectangleを作る
                Dim rectBase As Rectangle
                ' The area of the original now on screen: the whole bitmap, or the latest crop.
                If Me.m_lstTrimAreaHistory.Count = 0 Then
                    rectBase = New Rectangle(Point.Empty, Me.m_bmpBaseOrg.Size)
                Else
                    rectBase = Me.m_lstTrimAreaHistory(Me.m_lstTrimAreaHistory.Count - 1)
                End If

                Dim dblRatio As Double
                If Me.m_intImageRatio = 0 Then
                    ' Scales preview pixels to base pixels by the longer side, which holds under
                    ' rotation because rotation only swaps the sides. Fit mode uses the stretched
                    ' box size and zoom mode the displayed bitmap size; for a 2000x1000 base shown
                    ' at 500x250 the ratio is 4, so a selection of (10,20,50,30) becomes
                    ' (40,80,200,120).
                    dblRatio = Math.Max(rectBase.Width, rectBase.Height) / Math.Max(Me.picImage.Width, Me.picImage.Height)
                Else
                    dblRatio = Math.Max(rectBase.Width, rectBase.Height) / Math.Max(Me.picImage.Image.Width, Me.picImage.Image.Height)

                End If

                ' Floor on the origin and ceiling on the size, so partly covered pixels stay
                ' inside the crop.
                Dim rectRatioArea As Rectangle = New Rectangle(Math.Floor(rectSel.X * dblRatio) _
                                            , Math.Floor(rectSel.Y * dblRatio) _
                                            , Math.Ceiling(rectSel.Width * dblRatio) _
                                            , Math.Ceiling(rectSel.Height * dblRatio))

                ' For 90 and 270 degrees, the base size is swapped to match the rotated view
                ' before mapping back.
                Dim szRotate As Size = rectBase.Size

                Select Case Me.m_imgEdit.DisplayAngle
                    Case clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle90 _
                                , clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle270
                        szRotate = New Size(szRotate.Height, szRotate.Width)
                End Select

                '各状態の向きを0にした時の領域を取得
                rectRatioArea = clsPatStory_Common_CW_BL.GetRotatedArea(szRotate _
                                                          , rectRatioArea _
                                                          , clsPatStory_Common_CW_BL.AngleToRotationFrom0(Me.m_imgEdit.DisplayAngle) _
                                                          , True)

                ' Offsets by the current crop's origin, giving coordinates within m_bmpBaseOrg.
                rectRatioArea.X += rectBase.X
                rectRatioArea.Y += rectBase.Y

                'クリップイメージのスタート
                Me.AllowClipImage = False

                Me.m_recTrimArea = rectRatioArea
                ' Queued with BeginInvoke, so the crop and the preview rebuild run after the paint
                ' handler returns rather than inside it.
                Me.m_sncTrim = Me.picImage.BeginInvoke(New Action(AddressOf TrimImage))

            Else
                '合同図面範囲を選択中
                ControlPaint.DrawFocusRectangle(e.Graphics, rectSel)

            End If


        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.picImage_Paint", ex)
        End Try
    End Sub

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Shows the wait label while loading, and in Finally hides it and clears m_blnSetForm, the
    ''' first point at which the change handlers respond.
    ''' </summary>
    Private Sub SetInit()

        'Initialize画面
        Try


            Me.SetlblWait(True)


            ' A bitmap built from a file keeps that file open while the bitmap lives; the clone is
            ' the one edited and replaced.
            Me.m_bmpBaseOrg = New Bitmap(Me.m_liiOrg.BaseTempImage.FileName)
            Me.m_bmpBaseEdit = DirectCast(Me.m_bmpBaseOrg.Clone(), Bitmap)

            'コピー用にImageInfoクローン
            Me.m_imgEdit = Me.m_liiOrg.Image.Copy(False)


            Me.m_blntrbMouseDown = False
            'Set取り消しボタン
            Me.SetcmdUndoEnabled()

            'Setトラックバー
            Me.SettrbRatio()

            'Set表示用イメージ
            Me.SetPicImage(False)

        Finally

            Me.SetlblWait(False)

            Me.m_blnSetForm = False

        End Try

    End Sub

    Private Sub SettrbRatio()

        'Setトラックバー値
        Me.trbLevel.Value = Me.m_intLevel
        'Setレベルラベル
        Me.SetlblRatio()

    End Sub

    Private Sub SetlblRatio()

        'Setレベルラベル
        Me.lblLevel.Text = FormatPercent(CDbl(Me.trbLevel.Value / Me.trbLevel.Maximum), 0)

    End Sub

    Private Sub SetcmdUndoEnabled()

        '戻るボタンの状態設定
        Dim blnEnabled As Boolean = (Me.m_lstTrimAreaHistory.Count > 0)
        Me.cmdUndo.Enabled = blnEnabled
        Me.cmiUndo.Enabled = blnEnabled
    End Sub


    Private Sub SetLevelEnabled()

        '濃度調節の設定
        Me.gbxLevel.Enabled = Me.rdoBlackWhite.Checked

    End Sub

    ''' <summary>
    ''' On True, disposes and clears the preview, hides it and shows the wait label, and Update
    ''' repaints at once because the work that follows runs on the UI thread.
    ''' </summary>
    Private Sub SetlblWait(ByVal blnShowWait As Boolean)

        If blnShowWait Then
            Dim imgOld As Image = Me.picImage.Image
            Me.picImage.Image = Nothing
            If imgOld IsNot Nothing Then imgOld.Dispose()
            Me.picImage.Update()
        End If

        Me.picImage.Visible = Not blnShowWait
        Me.lblWait.Visible = blnShowWait
        Me.Update()
    End Sub

    Private Sub TrimImage()

        Try
            ' The rectangle is added to history only after the crop succeeds, and Finally clears
            ' the pending area so a repeated call does nothing.
            If Me.m_recTrimArea <> Rectangle.Empty Then
                Me.CreateTrimmedImage(Me.m_recTrimArea)
                Me.m_lstTrimAreaHistory.Add(Me.m_recTrimArea)
                Me.SetcmdUndoEnabled()
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageType.TrimImage", ex)
        Finally
            Me.m_recTrimArea = Rectangle.Empty
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the preview without keeping the scroll position.
    ''' </summary>
    Private Sub RotateImage(ByVal rot As clsPatStory_Common_CW_BL.IMAGE_ROTATION)

        Me.m_imgEdit.RotateDisplayAngle(rot)
        Me.SetPicImage()

    End Sub

    Private Sub ZoomImage(ByVal intRatio As Integer)

        ' Reselecting the current zoom does nothing.
        If intRatio = Me.m_intImageRatio Then Exit Sub

        Dim blnOrgSetForm As Boolean = Me.m_blnSetForm

        Try

            ' Raised so that assigning the combo below does not re-enter through its change
            ' handler; both menu and combo are synced whichever one started the change.
            Me.m_blnSetForm = True

            Me.m_intImageRatio = intRatio

            Me.SetPicImage()

            clsPatStoryCW_BL.SetImageZoomMenuChecked(Me.cmiSetImageZoom, Me.m_intImageRatio)
            Me.cboZoom.SelectedValue = intRatio

        Finally
            Me.m_blnSetForm = blnOrgSetForm
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the preview and always cancels any crop selection. Zoom 0 uses a ratio of 1.0 with
    ''' stretch-to-fit, while 150 gives 1.5, so an 800x600 result becomes 1200x900 with AutoSize and
    ''' the panel scrolls.
    ''' </summary>
    Private Sub SetPicImage(Optional ByVal blnKeepScroll As Boolean = False)
        Dim bmpSource As Bitmap = Nothing

        Dim dblZoomRatio As Double

        Dim posOldScroll As Point = Point.Empty
        If blnKeepScroll Then
            posOldScroll = Me.pnlImage.AutoScrollPosition
        End If

        Try

            '待機メッセージ表示
            Me.SetlblWait(True)

            'ドラッグ設定処理
            Me.InitClipImagePara()

            If Me.m_intImageRatio = 0 Then
                dblZoomRatio = 1.0
            Else
                dblZoomRatio = Me.m_intImageRatio / 100.0
            End If

            '表示用ビットマップを取得
            Using bmpResult As Bitmap = Me.GetResultImage()
                ' The scaled copy outlives the Using block, which disposes the bitmap
                ' GetResultImage returned.
                bmpSource = New Bitmap(bmpResult _
                                       , Math.Floor(bmpResult.Width * dblZoomRatio) _
                                       , Math.Floor(bmpResult.Height * dblZoomRatio))

                If Me.m_intImageRatio = 0 Then
                    Me.picImage.SizeMode = PictureBoxSizeMode.StretchImage
                    Dim szShrink As Size = clsPatStory_Common_CW_BL.GetShrinkSize(bmpSource.Size, Me.pnlImage.Width - 3, Me.pnlImage.Height - 3)
                    Me.picImage.Size = szShrink
                Else

                    Me.picImage.SizeMode = PictureBoxSizeMode.AutoSize
                End If

                Me.picImage.Image = bmpSource
            End Using

        Finally
            '待機メッセージを消去
            Me.SetlblWait(False)

            '表示レベルを保存
            Me.m_intLevel = Me.trbLevel.Value

            'スクロールの復元
            If posOldScroll <> Point.Empty Then
                ' The saved position was negative, so it is negated for the setter; a position at
                ' the origin needs no restore.
                Me.pnlImage.AutoScrollPosition = New Point(0 - posOldScroll.X, 0 - posOldScroll.Y)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The format follows the radio buttons and the cut-off is applied only in black-and-white
    ''' mode; SetImageFormat runs before GetDisplayImage, whose bitmap the caller disposes.
    ''' </summary>
    Private Function GetResultImage() As Bitmap

        Dim fmtNext As clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE = clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.GrayScale
        If Me.rdoBlackWhite.Checked Then
            fmtNext = clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Binary

            Me.m_imgEdit.CutOff = Me.trbLevel.Value
        End If

        '画像形式を設定
        Me.m_imgEdit.FormatType = fmtNext

        Me.m_imgEdit.SetImageFormat()

        Return Me.m_imgEdit.GetDisplayImage()

    End Function

    ''' <summary>
    ''' The empty rectangle makes the other overload restore the full original.
    ''' </summary>
    Private Sub CreateTrimmedImage()

        Me.CreateTrimmedImage(Rectangle.Empty)

    End Sub

    ''' <summary>
    ''' Cuts rect out of m_bmpBaseOrg, copying its resolution so the physical size is kept, saves a
    ''' shrunk copy to a new temp file that becomes m_imgEdit's image source, then keeps the cut
    ''' bitmap as m_bmpBaseEdit and rebuilds the preview.
    ''' </summary>
    Private Sub CreateTrimmedImage(ByVal rect As Rectangle)

        Dim bmpTrim As Bitmap = Nothing

        If rect = Rectangle.Empty Then
            bmpTrim = DirectCast(Me.m_bmpBaseOrg.Clone(), Bitmap)
        Else

            bmpTrim = New Bitmap(rect.Width, rect.Height)
            bmpTrim.SetResolution(Me.m_bmpBaseOrg.HorizontalResolution, Me.m_bmpBaseOrg.VerticalResolution)
            Using g As Graphics = Graphics.FromImage(bmpTrim)
                g.DrawImage(Me.m_bmpBaseOrg, New Rectangle(Point.Empty, rect.Size), rect, GraphicsUnit.Pixel)
            End Using

        End If


        'アスペクト比固定
        Dim bmpShrink As Bitmap = clsPatStory_Common_CW_BL.ShrinkImage(bmpTrim, 0, 0)
        Try
            '一時ファイル
            Dim tmpFile As New clsUtil_CW.TempFile("", False)

            bmpShrink.Save(tmpFile.FileName)

            Me.m_imgEdit.TempFile = tmpFile
        Finally
            If bmpShrink IsNot Nothing Then
                bmpShrink.Dispose()
            End If
        End Try


        ' The previous edit bitmap is disposed only after the new temp file is in place.
        If Me.m_bmpBaseEdit IsNot Nothing Then Me.m_bmpBaseEdit.Dispose()
        '戻る対象のバックアップと差し替え
        Me.m_bmpBaseEdit = bmpTrim

        Me.SetPicImage()

    End Sub

    ''' <summary>
    ''' Disarms cropping and drops any selection in progress.
    ''' </summary>
    Private Sub InitClipImagePara()

        Me.AllowClipImage = False
        Me.m_blnreqClipImage = False
        Me.m_blnImgDragging = False
        Me.m_posImgSelStart = Point.Empty
        Me.m_posImgSelEnd = Point.Empty
    End Sub

#End Region

End Class

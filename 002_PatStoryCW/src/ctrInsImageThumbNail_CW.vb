' A user control that shows one loaded image as a thumbnail and lets the user pick a document type
' and image number for it, tick whether to import it, rotate it, or ask for a preview. The
' constructor stores the image and a dictionary of image numbers keyed by document type code.
' SetInit then fills the document-type combo, picks a default type and draws the thumbnail; its
' Finally block fills the image-number combo and clears the loading flag. While m_blnLoad is True,
' the combo and checkbox handlers return early. Rotation goes through the image object and then
' redraws, and previewing is handed to the host through RequestPreviewImage.
Imports PatStoryCW.PatStoryCommon
Public Class ctrInsImageThumbNail_CW

    Private Const TIP_ROTATE_MENU As String =
        "旋转图像菜单。"

    Private Const TIP_SET_IMAGE_INFO As String =
        "进行图像的设定和剪切。"

    Private m_img As clsPatStoryCW_BL.LoadImageInfo
    ''' <summary>
    ''' Keyed by document type code such as "CLAIM"; the Value of each pair is the image-number text
    ''' listed in cboImageNo. The caller's dictionary reference is kept, not copied.
    ''' </summary>
    Private m_dicDocImageNo As Generic.Dictionary(Of String, Generic.List(Of Generic.KeyValuePair(Of String, String)))

    Private m_ang As clsPatStory_Common_CW_BL.IMAGE_ANGLE = clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0
    Private m_intImageType As Integer
    ''' <summary>
    ''' Stays True from construction until the end of SetInit, so change events raised while the
    ''' controls are being filled do not rebuild the number list early.
    ''' </summary>
    Private m_blnLoad As Boolean = True
    Public Sub New(img As clsPatStoryCW_BL.LoadImageInfo, dicDocImageNo As Generic.Dictionary(Of String, Generic.List(Of Generic.KeyValuePair(Of String, String))))
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_img = img
        m_dicDocImageNo = dicDocImageNo

        ' Must run after both fields are assigned, because SetInit reads m_img and
        ' m_dicDocImageNo.
        SetInit()
    End Sub

    Public Event RequestPreviewImage(sender As Object, e As EventArgs)

    ''' <summary>
    ''' After loading, setting this fires chkImport_CheckedChanged, which enables or disables
    ''' pnlImgNo to match.
    ''' </summary>
    Public Property ReqImport As Boolean
        Get
            Return chkImport.Checked
        End Get
        Set(ByVal value As Boolean)
            chkImport.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the combo's text rather than a selected item; SetImageNoCombo sets it through Text
    ''' or SelectedIndex.
    ''' </summary>
    Public ReadOnly Property ImageNo As String
        Get
            Return cboImageNo.Text
        End Get
    End Property
    Public ReadOnly Property ImageInfo As clsPatStoryCW_BL.LoadImageInfo
        Get
            Return m_img
        End Get
    End Property
    ''' <summary>
    ''' SelectedValue comes from the ID column of the table bound in SetInit, for example
    ''' "SUMMARYFIG".
    ''' </summary>
    Public ReadOnly Property DocID As String
        Get
            Return CStr(cboDocType.SelectedValue)
        End Get
    End Property
    ''' <summary>
    ''' Shrinks the display image to fit picImage and keeps its aspect ratio; it never enlarges.
    ''' Example: a 100x80 box and a 400x200 image give scales 0.25 and 0.4, so 0.25 is used and the
    ''' result is 100x50.
    ''' </summary>
    Public Sub ShowThumbNail()
        Dim bmpImage As Bitmap
        Dim dblScaleW As Double = 1
        Dim dblScaleH As Double = 1
        Dim vntScale As Object
        Dim intPbW As Integer = Me.picImage.Size.Width
        Dim intPbH As Integer = picImage.Size.Height
        Dim intImgW As Integer
        Dim intImgH As Integer
        ' bmpOrg is disposed when the Using block ends, so the control keeps its own resized
        ' bitmap or clone.
        Using bmpOrg As Bitmap = m_img.Image.GetDisplayImage
            intImgW = bmpOrg.Size.Width
            intImgH = bmpOrg.Size.Height

            If intImgW > intPbW Then
                dblScaleW = intPbW / intImgW
            End If
            If intImgH > intPbH Then
                dblScaleH = intPbH / intImgH
            End If
            ' Using the smaller of the two scales keeps both dimensions inside the box.
            If dblScaleW < 1 OrElse dblScaleH < 1 Then
                If dblScaleW < dblScaleH Then
                    vntScale = dblScaleW
                Else
                    vntScale = dblScaleH
                End If
                ' 画像のサイズ変更
                bmpImage = New Bitmap(bmpOrg, CInt(intImgW * vntScale), CInt(intImgH * vntScale))
            Else
                bmpImage = bmpOrg.Clone
            End If
            ' The old bitmap is disposed only after the new one is assigned, so the picture box
            ' never points at a disposed image, and repeated rotations do not pile up bitmaps.
            Dim imgOld As Image = picImage.Image
            picImage.Image = bmpImage
            If imgOld IsNot Nothing Then
                imgOld.Dispose()
            End If
        End Using
    End Sub
    Public Sub SetFocusImageNo()
        Me.cboImageNo.Focus()
    End Sub

    Private Sub cmdRotate_MouseClick(sender As Object, e As MouseEventArgs) Handles cmdRotate.MouseClick
        Try
            ' Opens the rotate context menu at the screen position of the cursor.
            Me.cmn.Show(Cursor.Position)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.cmdRotate_MouseClick", ex)
        End Try
    End Sub

    Private Sub cmdPreviewImage_Click(sender As Object, e As EventArgs) Handles cmdPreviewImage.Click
        Try
            PreviewImage()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.cmdPreviewImage_Click", ex)
        End Try
    End Sub

    Private Sub cmiRotRight_Click(sender As Object, e As EventArgs) Handles cmiRotRight.Click
        Try
            RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate90)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.cmiRotRight_Click", ex)
        End Try
    End Sub

    Private Sub cmiRotLeft_Click(sender As Object, e As EventArgs) Handles cmiRotLeft.Click
        Try
            RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate270)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.cmiRotLeft_Click", ex)
        End Try
    End Sub

    Private Sub cmiRot180_Click(sender As Object, e As EventArgs) Handles cmiRot180.Click
        Try
            RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate180)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.cmiRot180_Click", ex)
        End Try
    End Sub

    Private Sub cboDocType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDocType.SelectedIndexChanged
        Try
            ' During SetInit, the Finally block calls SetImageNoCombo once instead.
            If m_blnLoad Then
                Return
            End If
            SetImageNoCombo()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrInsImageThumbNail.cboDocType_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub chkImport_CheckedChanged(sender As Object, e As EventArgs) Handles chkImport.CheckedChanged
        Try
            If m_blnLoad Then
                Return
            End If
            SetImgNoEnabled()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.chkImport_CheckedChanged", ex)
        End Try
    End Sub

    Private Sub picImage_DoubleClick(sender As Object, e As EventArgs) Handles picImage.DoubleClick
        Try
            PreviewImage()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.picImage_DoubleClick", ex)
        End Try
    End Sub

    Private Sub ctrTableEtcThumbNail_MouseDown(sender As Object, e As EventArgs) Handles picImage.MouseDown, MyBase.MouseDown
        Try
            ' A click on the picture or on the control background moves focus to the parent
            ' container.
            Me.Parent.Focus()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrTableEtcThumbNail.ctrTableEtcThumbNail_MouseDown", ex)
        End Try
    End Sub

    Private Sub SetInit()
        Dim dt As DataTable
        Dim lstDocId As Generic.List(Of String)
        Dim strDocIdFirst As String
        Dim strFileName As String
        Dim dr As DataRow
        Try
            Call tip.SetToolTip(Me.cmdRotate, TIP_ROTATE_MENU)
            Call tip.SetToolTip(Me.cmdPreviewImage, TIP_SET_IMAGE_INFO)
            '表区分設定
            dt = New DataTable
            dt.Columns.Add("ID", GetType(String))
            dt.Columns.Add("TEXT", GetType(String))
            lstDocId = New Generic.List(Of String)
            lstDocId.Add("FIGURE")
            lstDocId.Add("SPECIFICATION")
            lstDocId.Add("CLAIM")
            lstDocId.Add("SUMMARY")
            lstDocId.Add("SUMMARYFIG")

            strDocIdFirst = ""
            ' Only types whose lists have entries get a row. The first of these, in this fixed
            ' order, is the fallback default.
            For Each strDocTypeCD As String In lstDocId
                If m_dicDocImageNo.ContainsKey(strDocTypeCD) = True Then
                    Dim lst = m_dicDocImageNo(strDocTypeCD)
                    If lst.Count > 0 Then
                        If strDocIdFirst = "" Then
                            strDocIdFirst = strDocTypeCD
                        End If
                        dr = dt.NewRow
                        dr("ID") = strDocTypeCD
                        dr("TEXT") = clsPatStoryCW_BL.GetDocName(strDocTypeCD)
                        dt.Rows.Add(dr)
                    End If
                End If
            Next

            dt.AcceptChanges()
            cboDocType.DataSource = dt
            cboDocType.ValueMember = "ID"
            cboDocType.DisplayMember = "TEXT"
            'デフォルトの文書区分選択
            strFileName = IO.Path.GetFileNameWithoutExtension(m_img.DisplayName)
            ' A second pass overrides that default with the first dictionary key, in enumeration
            ' order, that has a value ending in this image's number. The [^\d] prefix requires a
            ' non-digit just before the number, so it cannot be the tail of a longer number.
            For Each strCD As String In m_dicDocImageNo.Keys
                Dim lstImageNo As Generic.List(Of Generic.KeyValuePair(Of String, String)) = m_dicDocImageNo(strCD)
                Dim hit = lstImageNo.Exists(Function(x) (System.Text.RegularExpressions.Regex.IsMatch("" _
                                                                     & x.Value,
                                                                 "[^\d]" & clsUtil_CW.GetWideNarrowPattern(m_img.No, True) & "$")
                   ))
                If hit = True Then
                    strDocIdFirst = strCD
                    Exit For
                End If

            Next

            ' If no type had entries and nothing matched, SUMMARYFIG is selected.
            If strDocIdFirst = "" Then
                cboDocType.SelectedValue = "SUMMARYFIG"
            Else

                cboDocType.SelectedValue = strDocIdFirst
            End If
            lblFileName.Text = m_img.GetEllipsisDisplayName(lblFileName.Width, lblFileName.Font, True)
            chkImport.Checked = m_img.DefaultCheck
            Call ShowThumbNail()
        Finally
            SetImageNoCombo()
            SetImgNoEnabled()
            m_blnLoad = False
        End Try
    End Sub

    Private Sub SetImageNoCombo()
        Dim strDocID As String = CStr(cboDocType.SelectedValue)
        ' The selected ID must be a key of the dictionary, or the indexer throws.
        Dim lstImageNo As Generic.List(Of Generic.KeyValuePair(Of String, String)) = m_dicDocImageNo(strDocID)
        Me.cboImageNo.Items.Clear()
        Dim strDefaultSel As String = ""
        ' Every value is listed. strDefaultSel is overwritten on each match, so the last matching
        ' value wins.
        For Each kv As Generic.KeyValuePair(Of String, String) In lstImageNo
            Dim strImgNo As String = kv.Value
            Me.cboImageNo.Items.Add(strImgNo)
            If System.Text.RegularExpressions.Regex.IsMatch("" & strImgNo,
                                                            "[^\d]" & clsUtil_CW.GetWideNarrowPattern(m_img.No, True) & "$") Then
                strDefaultSel = strImgNo
            End If
        Next
        If strDefaultSel <> "" Then
            Me.cboImageNo.Text = strDefaultSel
        End If
        ' If nothing matched, the first item is selected. With an empty list, the combo stays
        ' empty.
        If Me.cboImageNo.Items.Count > 0 Then
            If Me.cboImageNo.SelectedIndex < 0 Then
                Me.cboImageNo.SelectedIndex = 0
            End If
        End If

        ' For the summary figure the number cannot be chosen, so the combo is disabled.
        If strDocID = "SUMMARYFIG" Then
            cboImageNo.Enabled = False
        Else
            cboImageNo.Enabled = True
        End If
    End Sub

    Private Sub SetImgNoEnabled()
        ' The image-number panel is usable only while the image is marked for import.
        Me.pnlImgNo.Enabled = chkImport.Checked
    End Sub

    Private Sub RotateImage(rot As clsPatStory_Common_CW_BL.IMAGE_ROTATION)
        ' The rotation is applied to the image object itself. ShowThumbNail then rereads
        ' GetDisplayImage to redraw it.
        Call m_img.RotateImage(rot)
        Call ShowThumbNail()
    End Sub

    Private Sub PreviewImage()
        ' Both the preview button and a double-click on the picture end here, and the host decides
        ' how to show the preview.
        RaiseEvent RequestPreviewImage(Me, New EventArgs())
    End Sub

End Class

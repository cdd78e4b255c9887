' Lets the user choose which loaded images to import, number them and optionally edit them, then
' checks the choice before the caller reads ImageInfoList. The constructor passes the image list
' and the per-document number dictionary to SetInit, which sorts the images, repairs out-of-range
' numbers and fills pnlImage with one thumbnail control per image. A thumbnail's preview request
' goes to PreviewImage, which opens the image-type dialog and either replaces that image in place
' or inserts a trimmed copy right after it. On OK, CheckImageData checks the thumbnails marked for
' import, and only when all checks pass does it fill the result list and let the dialog close with
' OK.
Option Strict On
Option Explicit On

Public Class dlgSelectInsImageFile_CW
    Private Const IMAGE_NO_MIN_LIMIT As Integer = 20
    Private Const IMAGE_NO_MAX_ALERT_LIMIT As Integer = 100
    ''' <summary>
    ''' Per-document numbering dictionary from the caller, stored before any thumbnail is built so
    ''' that thumbnails made in SetInit and in PreviewImage all receive this same object.
    ''' </summary>
    Private m_dicDocImageNo As Dictionary(Of String, List(Of KeyValuePair(Of String, String)))

    Public Enum IMAGE_TYPE
        Figure = 0
        Table = 1
        Chem = 2
        Math = 3
    End Enum

    ''' <summary>
    ''' Result list read by the caller after OK, filled only by CheckImageData once every selected
    ''' thumbnail has passed validation, in panel order.
    ''' </summary>
    Private m_lstInfImg As New List(Of dlgInsertImage_CW.ImageInfo)
    Public ReadOnly Property ImageInfoList() As List(Of dlgInsertImage_CW.ImageInfo)
        Get
            Return m_lstInfImg
        End Get
    End Property

    Public Sub New(lstImg As List(Of clsPatStoryCW_BL.LoadImageInfo), dicDocImageNo As Dictionary(Of String, List(Of KeyValuePair(Of String, String))))

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        SetInit(lstImg, dicDocImageNo)

    End Sub


    Private Sub cmdOK_Click(sender As Object, e As System.EventArgs) Handles cmdOK.Click
        Try
            ' A failed check has already shown its message and focused the offending thumbnail, so
            ' the dialog stays open for correction.
            If CheckImageData() = False Then Exit Sub
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageFile.cmdOK_Click", ex)
        End Try
    End Sub

    Private Sub ctr_RequestPreviewImage(sender As Object, e As EventArgs)
        Try
            ' The cast holds because this handler is attached only to thumbnail controls, in
            ' SetInit and in PreviewImage.
            PreviewImage(DirectCast(sender, ctrInsImageThumbNail_CW))
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageFile.tmb_RequestPreviewImage", ex)
        End Try
    End Sub

    Private Sub pnlImage_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Wired to the panel and to each thumbnail, so a click anywhere in the image area
            ' moves focus to the panel.
            pnlImage.Focus()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSelectImageFile.pnlImage_MouseDown", ex)
        End Try
    End Sub

    Private Sub SetInit(lstImg As List(Of clsPatStoryCW_BL.LoadImageInfo), dicDocImageNo As Dictionary(Of String, List(Of KeyValuePair(Of String, String))))
        m_dicDocImageNo = dicDocImageNo
        tip.SetToolTip(Me.cmdOK, "把选择的内容显示在前界面上并关闭此界面。")
        tip.SetToolTip(Me.cmdCancel, "关闭该窗口。")

        Dim iNoStart As Integer = 0
        ' Numbers are accepted only up to twice the image count, but the limit is never below
        ' IMAGE_NO_MIN_LIMIT: 5 images give 10, raised to 20, while 15 images give 30.
        Dim iNoMin As Integer = (iNoStart + lstImg.Count) * 2
        If iNoMin < IMAGE_NO_MIN_LIMIT Then iNoMin = IMAGE_NO_MIN_LIMIT
        ' Sorting by document, then image type, then the numeric sort key of the number fixes the
        ' thumbnail order, and the fallback numbers below follow this sorted position.
        lstImg = (From x In lstImg Order By x.DocID, x.Image.ImageType, New clsPatStory_Common_CW_BL.SignNumSortKey(x.No)).ToList
        Dim bllr As clsPatStoryCW_BL.LoadImageInfo
        For iin As Integer = 0 To lstImg.Count - 1
            bllr = lstImg(iin)
            ' A number whose numeric part is zero, negative or above the limit is replaced by the
            ' 1-based sorted position; with a limit of 20, an image with numeric part 25 in third
            ' place is given "3".
            If bllr.NumPartOfNo <= 0 OrElse bllr.NumPartOfNo > iNoMin Then bllr.No = CStr(iin + 1)
            Dim ctr As New ctrInsImageThumbNail_CW(bllr, m_dicDocImageNo)
            pnlImage.Controls.Add(ctr)
            AddHandler ctr.MouseDown, AddressOf pnlImage_MouseDown
            AddHandler ctr.RequestPreviewImage, AddressOf ctr_RequestPreviewImage
        Next
        AddHandler pnlImage.MouseDown, AddressOf pnlImage_MouseDown

    End Sub


    Private Sub PreviewImage(ctr As ctrInsImageThumbNail_CW)
        ' Saved before the thumbnails are rearranged; AutoScrollPosition reads back negative
        ' offsets but is set with positive ones, hence the negation when it is restored.
        Dim pnt As Point = pnlImage.AutoScrollPosition
        Using dlgIns As New dlgSelectInsImageType_CW(ctr.ImageInfo, False)
            If dlgIns.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim ctrWait As frmWait_CW = Nothing
                Dim blTrim As Boolean
                Dim strMsg As String
                Dim ctrNew As ctrInsImageThumbNail_CW
                Try
                    ctrWait = New frmWait_CW(Me)
                    ' Trimmed decides between adding a new thumbnail beside the original and
                    ' overwriting the original's image.
                    blTrim = dlgIns.Trimmed
                    If blTrim = True Then
                        strMsg = "添加新的图像．．．"
                    Else
                        strMsg = "转换图像．．．"
                    End If
                    ctrWait.ShowMsg(strMsg, False)
                    ctrWait.Update()
                    Me.Update()

                    If blTrim = True Then
                        Dim lstEx As New List(Of Control)
                        Dim blInfo As clsPatStoryCW_BL.LoadImageInfo = dlgIns.EditImage
                        ' The new thumbnail takes the original's number and the import flag, so
                        ' after this only the edited copy is marked for import.
                        blInfo.No = ctr.ImageNo
                        ctrNew = New ctrInsImageThumbNail_CW(blInfo, m_dicDocImageNo)
                        ctrNew.ReqImport = True

                        AddHandler ctrNew.MouseDown, AddressOf pnlImage_MouseDown
                        AddHandler ctrNew.RequestPreviewImage, AddressOf ctr_RequestPreviewImage

                        ctr.ReqImport = False
                        'ctr より後ろを一旦分離して、ctrNewをInsertします。
                        For iin As Integer = pnlImage.Controls.Count - 1 To 0 Step -1
                            Dim ctrX As Control = pnlImage.Controls(iin)
                            If ctrX.Equals(ctr) = True Then Exit For
                            lstEx.Insert(0, ctrX)
                            pnlImage.Controls.Remove(ctrX)
                        Next
                        pnlImage.Controls.Add(ctrNew)
                        For Each ctrX As Control In lstEx
                            pnlImage.Controls.Add(ctrX)
                        Next
                        pnlImage.AutoScrollPosition = New Drawing.Point(0 - pnt.X, 0 - pnt.Y)
                    Else
                        ' Only the image object is swapped; the thumbnail keeps its number,
                        ' document and import flag.
                        ctr.ImageInfo.Image = dlgIns.EditImage.Image
                        ctrNew = ctr
                    End If
                    ctrNew.ShowThumbNail()

                Finally
                    ' Runs even if building or showing the thumbnail throws; ctrWait is still
                    ' Nothing if its construction failed, which is why the check comes before
                    ' Close.
                    If clsUtil_CW.IsFormClosed(ctrWait) = False Then ctrWait.Close()
                    Me.Update()
                End Try
            End If
        End Using
    End Sub

    Private Function CheckImageData() As Boolean
        Dim dicImgNo As New Dictionary(Of String, List(Of String))
        ' Only thumbnails whose import flag is set are checked and returned, taken in the panel's
        ' control order.
        Dim lstImg As List(Of ctrInsImageThumbNail_CW) = (From cx As Object In pnlImage.Controls Where TypeOf cx Is ctrInsImageThumbNail_CW AndAlso CType(cx, ctrInsImageThumbNail_CW).ReqImport = True Select CType(cx, ctrInsImageThumbNail_CW)).ToList
        Dim strDocID As String = ""
        Dim strImageID As String = ""
        If lstImg.Count = 0 Then
            clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MT_UserErr, "确认", "{0}没有被选择。", "图像")
            Return False
        End If
        Dim ctr As ctrInsImageThumbNail_CW
        Dim lstNo As List(Of String)
        For irc As Integer = 0 To lstImg.Count - 1
            ctr = lstImg(irc)
            strDocID = ctr.DocID
            strImageID = ctr.ImageNo
            If strImageID = "" Then
                clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MT_UserErr, "确认", "{0}没有被选择。", "附图编号")
                pnlImage.ScrollControlIntoView(ctr)
                ctr.SetFocusImageNo()
                Return False
            End If

            ' Numbers are tracked per document, so the same number may appear in different
            ' documents but not twice within one; EqualNo does the comparison.
            If dicImgNo.ContainsKey(strDocID) = True Then
                lstNo = dicImgNo.Item(strDocID)
                If lstNo.Exists(Function(x) EqualNo(x, strImageID) = True) Then
                    ' A single-space number gets its own duplicate message naming the abstract
                    ' figure instead of the document and number.
                    If strImageID = " " Then
                        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MT_UserErr, "确认", "{0}重复。" & vbCrLf & "（{1}）", "摘要附图。")
                    Else
                        clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MT_UserErr, "确认", "{0}重复。" & vbCrLf & "（{1}）", "编号", clsPatStoryCW_BL.GetDocName(strDocID) & "・" & strImageID)
                    End If
                    pnlImage.ScrollControlIntoView(ctr)
                    ctr.SetFocusImageNo()
                    Return False
                End If
            Else
                lstNo = New List(Of String)()
                dicImgNo.Add(strDocID, lstNo)
            End If
            lstNo.Add(strImageID)
            Dim blInfo As clsPatStoryCW_BL.LoadImageInfo = ctr.ImageInfo
            Dim ifImage As clsPatStory_DocCommon_CW.ImageInfo = blInfo.Image
            Dim szDoc As Drawing.Size = ifImage.ImageSize
            Dim wd As Integer
            Dim ht As Integer
            ' Angle0 and Angle180 keep the stored width and height; every other angle swaps them.
            ' For example, a stored 3000×2000 image at another angle is checked as 2000 wide by
            ' 3000 high.
            Select Case ifImage.DisplayAngle
                Case clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle0, clsPatStory_Common_CW_BL.IMAGE_ANGLE.Angle180
                    wd = szDoc.Width
                    ht = szDoc.Height
                Case Else
                    wd = szDoc.Height
                    ht = szDoc.Width
            End Select
            ' The limits are inclusive: a checked size of 2677×4015 passes, while 2678×100 fails
            ' on width alone.
            If wd > 2677 OrElse ht > 4015 Then
                clsPatStory_Msg_CW.ShowMsg(Me, clsPatStory_Msg_CW.MSG_TYPE.MT_UserErr, "确认", "图像尺寸超过规定（{0}×{1}像素）。" & vbCrLf & "（{2}：{3}×{4} pixel）", _
                        CStr(2677), CStr(4015), clsPatStoryCW_BL.GetDocName(strDocID) & "・" & strImageID, CStr(wd), CStr(ht))
                pnlImage.ScrollControlIntoView(ctr)
                ctr.SetFocusImageNo()
                Return False
            End If
        Next
        ' Reached only after every selected thumbnail passed, so a failed check adds nothing to
        ' the result list.
        For iin As Integer = 0 To lstImg.Count - 1
            ctr = lstImg(iin)
            strDocID = ctr.DocID
            Dim bllr As clsPatStoryCW_BL.LoadImageInfo = ctr.ImageInfo
            Dim ifImage As clsPatStory_DocCommon_CW.ImageInfo = bllr.Image
            ' The angle chosen for display becomes the document angle of each image handed back.
            ifImage.DocumentAngle = ifImage.DisplayAngle
            strImageID = ctr.ImageNo
            m_lstInfImg.Add(New dlgInsertImage_CW.ImageInfo(ifImage, strDocID, strImageID))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Two numbers count as equal when PrepareImageNoHyphen maps them to the same string.
    ''' </summary>
    Private Function EqualNo(strNo1 As String, strNo2 As String) As Boolean
        Return PrepareImageNoHyphen(strNo1) = PrepareImageNoHyphen(strNo2)
    End Function

    ''' <summary>
    ''' Public wrapper that passes the number straight to the shared clsPatStory_DocCommon_CW
    ''' routine.
    ''' </summary>
    Public Function PrepareImageNoHyphen(strNo As String) As String
        Return clsPatStory_DocCommon_CW.PrepareImageNoHyphen(strNo)
    End Function

End Class

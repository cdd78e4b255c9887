' A user control that shows one figure image of a document, with its figure number, a source
' message and a right-click menu. The constructor stores the owner control and calls SetInit,
' which records the header ID and image data, fills the labels and then calls SetImage to build
' and show a shrunken bitmap. The rotate menu items change the image's display angle and call
' SetImage again. Double-click or the menu calls ShowSpecData, which picks matching sentences from
' the owner's SentenceFigInfoList and asks the owner to show them. The picture box bitmap is
' disposed whenever it is replaced and when the control is disposed.
#Region " クラス定義 "
Public Class ctrRefImagesCW

#Region " メンバー定義 "
    Private m_intHeaderID As Integer
    Private m_ctrOwner As ctrSearchSpecData_CW
    Private m_docImg As clsPatStory_DocCommon_CW.DocDataImage
#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' The owner must be assigned before SetInit, because SetInit calls
    ''' m_ctrOwner.GetDocSourceName.
    ''' </summary>
    Public Sub New(ctrOwner As ctrSearchSpecData_CW, intHeaderID As Integer, docImg As clsPatStory_DocCommon_CW.DocDataImage)
        MyBase.New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.m_ctrOwner = ctrOwner
        SetInit(intHeaderID, docImg)
    End Sub
#End Region

#Region " プロパティー "
    ''' <summary>画像情報を返却する</summary>
    Public ReadOnly Property DocImage() As clsPatStory_DocCommon_CW.DocDataImage
        Get
            Return Me.m_docImg
        End Get
    End Property
#End Region

#Region " イベントハンドラー "
    ''' <summary>
    ''' Releases the bitmap that SetImage created for picImage.
    ''' </summary>
    Private Sub ctrRefImages_Disposed(sender As Object, e As EventArgs) _
            Handles Me.Disposed
        Try
            '画像をクリアする
            ClearPictureImage()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.ctrRefImages_Disposed", ex)
        End Try
    End Sub

    ''' <summary>
    ''' A click on the control, the label or the picture gives focus to the parent, so this control
    ''' never keeps focus; TabStop is also set to False in SetInit.
    ''' </summary>
    Private Sub ctr_MouseDown(sender As Object, e As MouseEventArgs) _
            Handles Me.MouseDown, lblFigNo.MouseDown, picImage.MouseDown
        Try
            'フォーカスを親コントロールに移す
            Me.Parent.Focus()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.ctr_MouseDown", ex)
        End Try
    End Sub

    Private Sub ctr_DoubleClick(sender As Object, e As MouseEventArgs) _
            Handles Me.DoubleClick, lblFigNo.DoubleClick, picImage.DoubleClick
        Try
            '明細データを表示する
            ShowSpecData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.ctr_DoubleClick", ex)
        End Try
    End Sub

    Private Sub cmiExecPaint_Figure_Click(sender As Object, e As EventArgs) _
            Handles cmiExecPaint_Figure.Click
        Try
            clsPatStory_DocCommon_CW.SaveImageFile(m_docImg, True)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.cmiExecPaint_Figure_Click", ex)
        End Try
    End Sub

    Private Sub cmiRotRight_Click(sender As Object, e As EventArgs) _
            Handles cmiRotRight.Click
        Try
            RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate90)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.cmiRotRight_Click", ex)
        End Try
    End Sub

    Private Sub cmiRotLeft_Click(sender As Object, e As EventArgs) _
            Handles cmiRotLeft.Click
        Try
            RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate270)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.cmiRotLeft_Click", ex)
        End Try
    End Sub

    Private Sub cmiRot180_Click(sender As Object, e As EventArgs) _
            Handles cmiRot180.Click
        Try
            RotateImage(clsPatStory_Common_CW_BL.IMAGE_ROTATION.Rotate180)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.cmiRot180_Click", ex)
        End Try
    End Sub

    Private Sub cmiShowSpecData_Click(sender As Object, e As EventArgs) _
            Handles cmiShowSpecData.Click
        Try
            '明細データを表示する
            ShowSpecData()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me.ParentForm, "ctrRefImages.cmiShowSpecData_Click", ex)
        End Try
    End Sub
#End Region

#Region " メソッド定義 "
    ''' <summary>画面初期化処理</summary>
    ''' <param name="intHeaderID">HEADERテーブルレコードID</param>
    ''' <param name="docImg">画像情報</param>
    Private Sub SetInit(intHeaderID As Integer, docImg As clsPatStory_DocCommon_CW.DocDataImage)
        '画像情報の設定
        m_intHeaderID = intHeaderID
        m_docImg = docImg

        'タブストップ False
        Me.TabStop = False

        '図番号の設定
        Me.lblFigNo.Text = "图" & m_docImg.ImageNo

        'メッセージの設定
        Me.lblMsg.Left = Me.lblFigNo.Right
        Dim strMsg As String
        strMsg = m_ctrOwner.GetDocSourceName(intHeaderID)
        ' The context menu (rotate, save, show spec data) is attached only when an image exists.
        ' Otherwise the message gets the not-found suffix and the control has no menu.
        If m_docImg.ExistImage = True Then
            Me.ContextMenuStrip = Me.cmn
        Else
            strMsg &= "（图片不存在）"
        End If
        Me.lblMsg.Text = strMsg

        '画像表示
        SetImage()
    End Sub

    ''' <summary>画像の設定</summary>
    Private Sub SetImage()
        '画像をクリアする
        ClearPictureImage()

        ' Stays Nothing when there is no image, so the picture box is left empty.
        Dim bmpImage As Bitmap = Nothing
        If m_docImg.ExistImage = True Then
            '表示すべき画像を取得する
            Using bmpData As Bitmap = m_docImg.Image.GetDisplayImage()
                ' Using disposes the display bitmap once ShrinkImage returns. Only the shrunken
                ' result is kept in picImage; 640 and 960 are the bounds passed to ShrinkImage.
                bmpImage = clsPatStory_Common_CW_BL.ShrinkImage(bmpData, 640, 960)
            End Using
        End If
        Me.picImage.Image = bmpImage

        '高さなどの調整
        Me.Size = New Size(Me.picImage.Right, Me.picImage.Bottom + 20)
    End Sub

    ''' <summary>画像の回転</summary>
    ''' <param name="rot">回転角度</param>
    Private Sub RotateImage(rot As clsPatStory_Common_CW_BL.IMAGE_ROTATION)
        ' Without an image there is nothing to rotate; the rotate menu is not attached in that
        ' case either.
        If m_docImg.ExistImage = False Then Exit Sub

        '表示角度を計算
        With m_docImg.Image
            ' The relative rotation is combined with the current angle, and the result is stored
            ' on the image data before SetImage redraws.
            .DisplayAngle = clsPatStory_Common_CW_BL.PatentDocImage.GetNewAngle(.DisplayAngle, rot)

            '再表示
            SetImage()

            '親のFlowLayoutPanelをスクロール
            CType(Me.Parent, PatStoryCommon.ExFlowLayoutPanel).ScrollControlIntoView(Me)
        End With
    End Sub

    ''' <summary>PictureBox.Imageをクリア</summary>
    Private Sub ClearPictureImage()
        ' The image is detached from the PictureBox before it is disposed, so the box never holds
        ' a disposed image.
        Dim bmpImage As Image = Me.picImage.Image
        If bmpImage IsNot Nothing Then
            Me.picImage.Image = Nothing
            bmpImage.Dispose()
            bmpImage = Nothing
        End If
    End Sub

    ''' <summary>明細データの表示</summary>
    Private Sub ShowSpecData()
        '出现附图引用句际的明细数据及着手的图位置。
        '首先取得当前段落、哪个句子是以引用附图的句际。该一览当存在多个时，全部句际位置也全部抽出。

        '对象表头の出现附图一览项目位置情报を取得する。
        Dim lstSentence As List(Of ctrSearchSpecData_CW.SentenceFigInfo)
        lstSentence = m_ctrOwner.SentenceFigInfoList
        ' Keeps only the sentences of this header that cite this figure's number.
        lstSentence = lstSentence.FindAll(Function(x As ctrSearchSpecData_CW.SentenceFigInfo) _
                                          x.HeaderID = m_intHeaderID And
                                          x.FigNoList.Contains(m_docImg.ImageNo))

        '附图中的项目一览から最初の項目を取得する
        Dim lstItemID As List(Of String)
        ' Item IDs are sorted, then duplicates are removed. For example, DETAIL, CLAIMS, DETAIL
        ' becomes CLAIMS, DETAIL, so CLAIMS is taken unless FORM is present.
        lstItemID = lstSentence.OrderBy(Function(x) x.ItemID).Select(Function(x) x.ItemID). _
                                ToList().Distinct().ToList()

        '先頭の項目を採用する
        Dim strFirstItemID As String 'テーブル名 "FORM","CLAIMS","DETAIL"
        ' FORM is chosen whenever it appears or when no sentence cites the figure. In the second
        ' case the target sentence array below is empty.
        If lstItemID.Count = 0 OrElse lstItemID.Contains(clsPatStory_DocCommon_CW.ITEM_FORM) = True Then
            '「FORM」が対象の場合　または　見つからなかった場合 → 強制的に「FORM」とする
            strFirstItemID = clsPatStory_DocCommon_CW.ITEM_FORM
        Else
            strFirstItemID = lstItemID(0)
        End If

        '附图中の項目一覧から、項目IDが一致するものを取得し段落と文の情報を作成する
        Dim arrTargetSentence() As dlgSpecDataCW.TARGET_SENTENCE
        ' Takes the sentences of the chosen item, ordered by paragraph and then by sentence, as
        ' the positions for the dialog.
        arrTargetSentence = lstSentence.Where(Function(x) x.ItemID = strFirstItemID). _
                            OrderBy(Function(x) x.Paragraph).ThenBy(Function(x) x.Sentence). _
                            Select(Function(c) New dlgSpecDataCW.TARGET_SENTENCE( _
                                                        c.Paragraph, c.Sentence)).ToArray()

        '用文字列をアイテムIDで指定して画面を表示する
        m_ctrOwner.ShowSpecData(m_intHeaderID, strFirstItemID, m_docImg.ImageNo, arrTargetSentence)
    End Sub
#End Region

End Class
#End Region

''' <summary>
''' Displays figure images for a set of header ID and image number pairs handed in by the owning
''' search control. The constructor stores the owner and the initial pairs, and the Shown handler
''' passes those pairs to SetForm. SetForm asks the owner for each distinct header's
''' image-number-to-path list, copies each existing file to a temporary file, and adds one image
''' control per matched pair to the flow panel, stopping at MAX_IMAGE_COUNT. Closing the form
''' returns focus to the owner.
''' </summary>
Public Class dlgSpecImageDataCW
#Region "定数 "
    ''' <summary>
    ''' 表示件数の上限（制限）
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MAX_IMAGE_COUNT As Integer = 500
#End Region

#Region "構造体 "
    ''' <summary>
    ''' SetForm uses HeaderID to select the owner's image list and ImageNo as the key into that
    ''' list.
    ''' </summary>
    Public Structure IMAGE_INFO
        Public HeaderID As Integer
        Public ImageNo As String
        Public Sub New(ByVal intHeaderID As Integer,
                       ByVal strImageNo As String)
            Me.HeaderID = intHeaderID
            Me.ImageNo = strImageNo
        End Sub
    End Structure
#End Region

#Region "メンバー変数 "
    ''' <summary>
    ''' 初期状態で表示するイメージ情報
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ainfDefault() As IMAGE_INFO

    ''' <summary>
    ''' 呼び出し元フォーム
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ctrOwner As ctrSearchSpecData_CW
#End Region

#Region "公開メソッド "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ctrOwner">呼び出し元画面</param>
    ''' <param name="ainf">初期状態で表示するイメージ情報</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ctrOwner As ctrSearchSpecData_CW,
                   ByVal ainf() As IMAGE_INFO)
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' Must be set before SetForm runs, because SetForm calls GetTargetDataImageInfoList on it
        ' and FormClosing focuses it.
        m_ctrOwner = ctrOwner

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        SetInit()
        ' Only stored here; nothing is shown until the Shown handler passes this array to SetForm.
        m_ainfDefault = ainf
    End Sub

    ''' <summary>
    ''' 本フォームを表示します。
    ''' </summary>
    ''' <param name="ainf">表示するイメージ情報</param>
    ''' <remarks></remarks>
    Public Sub SetForm(ByVal ainf() As IMAGE_INFO)
        lblTitle.Text = "例文检索数据的附图"
        ' Tests the input count, not the number actually shown. With exactly 500 input pairs the
        ' note is appended, even if some pairs find no image and fewer controls appear.
        If (ainf.Count >= MAX_IMAGE_COUNT) Then
            lblTitle.Text &= "（显示到 " & MAX_IMAGE_COUNT.ToString & "件）"
        End If
        Me.Text = "例文检索数据的附图"

        'フォームの初期化
        flp.RemoveAllControls()

        ' The Finally block hides the wait label and shows the panel even if loading throws. The
        ' exception still reaches the caller, and the Shown handler reports it.
        Try
            'ユーザーに操作に待ってもらうため
            lblWait.Visible = True
            flp.Visible = False
            ' Forces a repaint so the wait label is visible before the slow loading begins.
            Me.Update()

            'データを取得
            Dim dicTarget As New Dictionary(Of Integer, Dictionary(Of String, String))
            ' Distinct makes the owner get asked once per header, even when many pairs share the
            ' same header.
            Dim aintHeaderID As List(Of Integer) =
                (From inf As IMAGE_INFO In ainf
                 Select inf.HeaderID).Distinct.ToList

            Dim dicImage As Dictionary(Of String, String)
            For Each intHeaderID As Integer In aintHeaderID
                dicImage = New Dictionary(Of String, String)
                Dim alstImageInfo As List(Of KeyValuePair(Of String, String))
                alstImageInfo = m_ctrOwner.GetTargetDataImageInfoList(intHeaderID)
                ' Headers that return an empty list are left out of dicTarget, so their pairs are
                ' skipped in the display loop.
                If (alstImageInfo.Count > 0) Then
                    For Each inf As KeyValuePair(Of String, String) In alstImageInfo
                        ' When an image number appears twice, the first path is kept. The check
                        ' also avoids the exception that Dictionary.Add throws on a duplicate key.
                        If Not dicImage.ContainsKey(inf.Key) Then _
                            dicImage.Add(inf.Key, inf.Value)
                    Next
                    dicTarget.Add(intHeaderID, dicImage)
                End If
            Next

            Dim i As Integer = 0
            For Each inf As IMAGE_INFO In ainf
                Dim intHeaderID As Integer = inf.HeaderID
                Dim strImageNo As String = inf.ImageNo
                If (dicTarget.ContainsKey(intHeaderID)) Then
                    dicImage = dicTarget(intHeaderID)
                    If dicImage.ContainsKey(strImageNo) Then
                        Dim strPath As String = dicImage.Item(strImageNo)
                        Dim temp As clsUtil_CW.TempFile = Nothing
                        ' If the file does not exist, temp stays Nothing and the image data is
                        ' built with Nothing, but its control is still added.
                        If System.IO.File.Exists(strPath) Then
                            temp = New clsUtil_CW.TempFile("", False)
                            ' The control works on a copy in a temporary file rather than the
                            ' source path. The overwrite flag lets the copy replace any file
                            ' already at the temporary name.
                            System.IO.File.Copy(strPath, temp.FileName, True)
                        End If

                        'イメージデータ作成
                        Dim curData As clsPatStory_DocCommon_CW.DocDataImage
                        curData = New clsPatStory_DocCommon_CW.DocDataImage(
                            strImageNo,
                            New clsPatStory_DocCommon_CW.ImageInfo(
                                clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure,
                                temp,
                                clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Original, 70, True))

                        '出力
                        Dim curCtr As New ctrRefImagesCW(m_ctrOwner, intHeaderID, curData)
                        flp.Controls.Add(curCtr)

                        'カウントアップ
                        i += 1
                        ' Counts only controls actually added. For example, with 600 matched
                        ' pairs, the loop stops right after the 500th control.
                        If (i >= MAX_IMAGE_COUNT) Then Exit For
                    End If
                End If
            Next
        Finally
            'ユーザーに操作に待ってもらうため
            lblWait.Visible = False

            'パッチのため(15件目以降が表示されない場合があるため
            Dim lbl As New Label
            ' The filler label uses the panel's colours so it is invisible. It is added after all
            ' image controls, per the existing note about items past the 15th not appearing.
            With lbl
                .AutoSize = False
                .Height = 10
                .Text = "　"
                .ForeColor = flp.BackColor  '表示する必要がないので
                .BackColor = flp.BackColor
            End With
            flp.Controls.Add(lbl)
            flp.UpdateControl(Nothing)

            '制御の再開
            flp.Visible = True
        End Try
    End Sub
#End Region

#Region "イベントハンドラー "
    ''' <summary>
    ''' 本フォームの表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dlgSpecImageData_Shown(sender As Object, e As EventArgs) _
        Handles MyBase.Shown
        Try
            ' Catching here keeps a loading failure from escaping the Shown event and shows it
            ' through ShowErr.
            SetForm(m_ainfDefault)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSpecImageData.dlgSpecImageData_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 本フォームのクロース
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dlgSpecImageData_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles MyBase.FormClosing
        ' Returns focus to the owner for every kind of close, not only the close button.
        m_ctrOwner.Focus()
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) _
        Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "dlgSpecImageData.cmdClose_Click", ex)
        End Try
    End Sub
#End Region

#Region "内部処理 "
    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInit()
        tip.SetToolTip(cmdClose, "关闭该窗口。")
    End Sub
#End Region

End Class

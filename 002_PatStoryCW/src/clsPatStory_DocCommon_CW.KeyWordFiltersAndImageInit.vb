Option Strict Off
Option Explicit On

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' 他の項目にキーワードを共有されていない（SAME_ITEM_IDで参照されていない）キーワード行
    ''' </summary>
    Private Shared Function FuncHeydKeyWord(ByVal drKeyWord As DataRow) As Boolean
        Return Not FuncNoHeydKeyWord(drKeyWord)
    End Function

    ''' <summary>
    ''' 他の項目とキーワードを共有している（SAME_ITEM_IDで参照されている）キーワード行
    ''' </summary>
    Private Shared Function FuncNoHeydKeyWord(ByVal drKeyWord As DataRow) As Boolean
        Dim strID As String = "" & drKeyWord("ID")
        ' Scans every row of m_dtDocKeyword on each call. Concatenating with "" turns DBNull into
        ' an empty string, so a row with an empty ID also counts as referenced by any row whose
        ' SAME_ITEM_ID is empty.
        Return m_dtDocKeyword.Rows.Cast(Of DataRow)().Any(Function(r) "" & r("SAME_ITEM_ID") = strID)
    End Function

    ''' <summary>
    ''' 項目IDとして有効なもの（空でないもの）
    ''' </summary>
    Private Shared Function FuncNumericOrNoNumeric(ByVal strID As String) As Boolean
        ' Only the empty string is rejected. Numeric and non-numeric IDs both pass.
        Return strID <> ""
    End Function

    ''' <summary>
    ''' キーワードを共有する項目を含む項目（IncludeOtherID）の検索条件
    ''' </summary>
    Private Class SameIDItem
        ''' <summary>
        ''' Must be set before FuncItem is used, because FuncItem reads it on every call.
        ''' </summary>
        Public ItemID As String

        Public Function FuncItem(ByVal item As SameItemID) As Boolean
            ' Plain string equality, so an item with an empty IncludeOtherID matches an empty
            ' ItemID.
            Return item.IncludeOtherID = ItemID
        End Function
    End Class

    Partial Public Class DocData

        '文書の先頭行キーワード種別
        Public Const KEYTYPE_FIRSTLINE As String = "FIRSTLINE"

        ''' <summary>
        ''' 共通文書データ行の画像種別を取得する
        ''' </summary>
        Private Function GetImageType(ByVal dr As DataRow) As clsPatStory_Common_CW_BL.IMAGE_TYPE
            ' Only these four exact IDs map to image kinds. Any other ID, including an empty or
            ' DBNull one, falls through to OtherDoc.
            Select Case "" & dr("ID")
                Case "FIGURE"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure
                Case "TABLE"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Table
                Case "CHEM"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Chem
                Case "MATH"
                    Return clsPatStory_Common_CW_BL.IMAGE_TYPE.Math
            End Select
            Return clsPatStory_Common_CW_BL.IMAGE_TYPE.OtherDoc
        End Function

    End Class

    Partial Public Class ImageInfo

        ''' <summary>
        ''' 画像ファイルから図面情報を作成する
        ''' </summary>
        ''' <param name="imgType">図の種類</param>
        ''' <param name="strFile">画像ファイル（空なら画像なし）</param>
        ''' <param name="fmt">図の格納形式</param>
        ''' <param name="intCutOffPercent">2値化の時の白黒境界域(%)</param>
        ''' <param name="blnConvImageFormat">画像の形式変換を通すか</param>
        Public Sub New(ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, ByVal strFile As String, ByVal fmt As IMAGE_FORMAT_TYPE, ByVal intCutOffPercent As Integer, ByVal blnConvImageFormat As Boolean)
            ' InitLists runs first, so the sign-area and colour lists and the display defaults
            ' exist before SetInit fills the object.
            InitLists()
            SetInit(imgType, strFile, fmt, intCutOffPercent, blnConvImageFormat)
        End Sub

        ''' <summary>
        ''' 一時ファイルから図面情報を作成する
        ''' </summary>
        Public Sub New(ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, ByVal tmpFile As clsUtil_CW.TempFile, ByVal fmt As IMAGE_FORMAT_TYPE, ByVal intCutOffPercent As Integer, ByVal blnConvImageFormat As Boolean)
            InitLists()
            SetInit(imgType, tmpFile, fmt, intCutOffPercent, blnConvImageFormat)
        End Sub

        Private Sub InitLists()
            m_lstFigureSignAreas = New List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
            m_lstTextColor = New List(Of clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR)
            m_intShowRatio = SHOW_RATIO_DEFAULT
            m_blnAllowCheckSign = True
        End Sub

        ''' <summary>
        ''' 表示用画像を作成する（符号領域の色付け、表等の数値の強調、指定範囲の枠）
        ''' </summary>
        ''' <param name="htc">符号ごとの色（Nothingなら色付けしない）</param>
        ''' <param name="blnHilightTableNum">表等の数値（指数・単位のある領域）を強調するか</param>
        ''' <param name="arec">枠で囲む範囲</param>
        Private Function GetDisplayImage(ByVal htc As clsPatStory_Common_CW_BL.HilightTextColor, ByVal blnHilightTableNum As Boolean, ByVal arec() As Rectangle) As Bitmap
            ' Without an image the caller gets Nothing and no bitmap is built.
            If Not Me.ExistImage Then
                Return Nothing
            End If

            ' The display file is used when one is set; otherwise the original file is used.
            Dim tmp As clsUtil_CW.TempFile = If(m_tmpDispFile, m_tmpOrgFile)
            Dim bmp As Bitmap
            ' ファイルをロックしないように複写する（32bppArgb: libgdiplus の RotateFlip は描画後の 24bpp 画像で落ちる）
            Using bmpFile As New Bitmap(tmp.FileName)
                ' The white fill under DrawImage makes transparent areas of the source white in
                ' the copy.
                bmp = New Bitmap(bmpFile.Width, bmpFile.Height, Imaging.PixelFormat.Format32bppArgb)
                bmp.SetResolution(bmpFile.HorizontalResolution, bmpFile.VerticalResolution)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawImage(bmpFile, 0, 0, bmpFile.Width, bmpFile.Height)
                End Using
            End Using

            ' Overlays stack in order: sign colours first, then yellow table-number marks over
            ' them, then red frames on top.
            Using g As Graphics = Graphics.FromImage(bmp)
                If htc IsNot Nothing Then
                    ' The colour list is rebuilt with one entry per sign area, in the same order
                    ' as m_lstFigureSignAreas. When htc is Nothing, the list keeps whatever an
                    ' earlier call left in it.
                    m_lstTextColor.Clear()
                    For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In m_lstFigureSignAreas
                        Dim tc As clsPatStory_Common_CW_BL.HilightTextColor.TEXT_COLOR = htc.GetTextColor(fsa.Sign)
                        m_lstTextColor.Add(tc)
                        ' An alpha of 128 makes the fill half transparent, so the figure stays
                        ' readable under the colour.
                        Using br As New SolidBrush(Color.FromArgb(128, tc.BackColor))
                            For Each rec As Rectangle In fsa.SignAreaList
                                g.FillRectangle(br, rec)
                            Next
                        End Using
                    Next
                End If

                If blnHilightTableNum Then
                    Using br As New SolidBrush(Color.FromArgb(128, Color.Yellow))
                        For Each fsa As clsPatStory_Common_CW_BL.FigureSignAreas In m_lstFigureSignAreas
                            ' Only areas carrying an exponent or a unit are marked. For example,
                            ' an area with Unit "mm" is filled yellow, and one with both fields
                            ' empty is skipped.
                            If fsa.Exponent <> "" OrElse fsa.Unit <> "" Then
                                For Each rec As Rectangle In fsa.SignAreaList
                                    g.FillRectangle(br, rec)
                                Next
                            End If
                        Next
                    End Using
                End If

                ' Rectangles are in unrotated image coordinates, because rotation happens only
                ' after all drawing.
                If arec IsNot Nothing Then
                    Using pen As New Pen(Color.Red, 2)
                        For Each rec As Rectangle In arec
                            g.DrawRectangle(pen, rec)
                        Next
                    End Using
                End If
            End Using

            ' Rotating last turns the overlays together with the image. The caller receives a new
            ' bitmap and is responsible for disposing it.
            clsPatStory_Common_CW_BL.RotateImage(bmp, clsPatStory_Common_CW_BL.AngleToRotationFrom0(m_angDisplay))
            Return bmp
        End Function

    End Class

End Class

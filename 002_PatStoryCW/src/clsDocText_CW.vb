' Turns a patent application file (Word, HTML, XML or plain text) into plain text split into
' application, specification, claims, abstract, abstract-figure and figures sections, plus lists
' of figure and table-type images. GetDocData resets all state through SetInit and picks a reader
' by extension. Word files are converted to HTML by automating Word, on a worker thread when a
' wait window is shown. HTML and XML are loaded into a WebBrowser docked on this form. Every
' reader ends in GetDataFromText, which splits the text into sections and fills the result fields
' read through the properties. Image tags cross the tag-stripping steps as marker strings.
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging
Imports PatStoryCW.PatStoryCommon
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports PatStoryCW.clsUtil_CW
Imports PatStoryCW.clsLog_CW
Imports PatStoryCW.clsPatStory_Exception_CW
Imports PatStoryCW.modPatStoryCW

''' <summary>
'''  取得資料ファイル（Word, XML, テキスト）の内容を取得するクラス
''' </summary>
''' <remarks></remarks>
Public Class clsDocText_CW
    Inherits System.Windows.Forms.Form

#Region "定数"
    ''' <summary>HTML変換のタイムアウト時間（秒）</summary>
    ''' <remarks></remarks>
    Private Const HTML_LOAD_TIMEOUT_SEC As Integer = 60

    ''' <summary>画像の開始タグ</summary>
    ''' <remarks></remarks>
    Private Const DOC_IMAGE_START As String = "＠＠＃＃IMAGESTART＃＃＠＠"

    ''' <summary>画像の終了タグ</summary>
    ''' <remarks></remarks>
    Private Const DOC_IMAGE_END As String = "＆＆％％IMAGEEND％％＆＆"

    ''' <summary>文書作成ナビ参考資料アプリのダミーの項目名</summary>
    ''' <remarks></remarks>
    Private Const DUMMY_APP_ITEM As String = "【ＤＵＭＭＹ】"

    ''' <summary>明細書に図、表、化学式の情報が入っていないVBAでの定数</summary>
    ''' <remarks></remarks>
    Private Const DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO As String = "SPECIFICATION_WITHOUT_FIGINFO"

    ''' <summary>明細書に図、表、化学式の情報だけが入っているVBAでの定数</summary>
    ''' <remarks></remarks>
    Private Const DOC_KEY_SPECIFICATION_ONLY_FIGINFO As String = "SPECIFICATION_ONLY_FIGINFO"

    ''' <summary>番号を表すグループ名</summary>
    ''' <remarks></remarks>
    Private Const ITEM_NO_GROUP As String = "NO_GROUP"

    ''' <summary>□内の番号を表す正規表現パターン</summary>
    ''' <remarks></remarks>
    Private Const ITEM_NO_PATTERN As String = "(?<" + ITEM_NO_GROUP + ">\d+)"

    ''' <summary>
    ''' Matches one bracketed item label such as 【ABC】 that has no 【 or 】 nested inside it.
    ''' </summary>
    Private Const ITEM_PATTERN As String = "【[^【】]*】"

    ''' <summary>Ghostscriptの実行ファイル名</summary>
    ''' <remarks></remarks>
    Private Const GS_EXE_FILE_NAME As String = "gswin32c.exe"

    ''' <summary>Ghostscriptのレジストリのパス (ベース)</summary>
    ''' <remarks></remarks>
    Private Const GS_REG_PATH_BASE As String = "SOFTWARE\GPL Ghostscript"

    ''' <summary>Ghostscriptのレジストリの値名 (DLL)</summary>
    ''' <remarks></remarks>
    Private Const GS_DLL_KEY As String = "GS_DLL"

    ''' <summary>Ghostscriptのレジストリの値名 (LIB)</summary>
    ''' <remarks></remarks>
    Private Const GS_LIB_KEY As String = "GS_LIB"

    ''' <summary>GhostScript実行時の引数</summary>
    ''' <remarks></remarks>
    Private Const GS_ARGUMENT As String = "-dSAFER -dBATCH -dNOPAUSE -dFirstPage={2} -dLastPage={2} -sDEVICE=pngalpha -r300 -sOutputFile=""{1}"" ""{0}"""

    ''' <summary>OLEに置き換える一時的な記号の書式</summary>
    ''' <remarks></remarks>
    Private Const OLE_MARK_FMT As String = "＝＃＠＄％＝＃＠＄％{0}％＄＠＃＝％＄＠＃＝"

    ''' <summary>OLEの画像のファイル名の接頭辞</summary>
    ''' <remarks></remarks>
    Private Const OLE_IMG_FILE_PRE As String = "ole"

    ''' <summary>OLEの画像ファイルを格納するサブフォルダー名</summary>
    ''' <remarks></remarks>
    Private Const OLE_IMG_PATH As String = "images"

    ''' <summary>OLEの画像に置き換えるImgタグの書式</summary>
    ''' <remarks></remarks>
    Private Const OLE_IMG_SRC_PTN As String = "<img src=""./images/ole$2.png"">"

#End Region

#Region "Private変数"
    ''' <summary>変換元のドキュメントファイル</summary>
    ''' <remarks></remarks>
    Private m_strDocFile As String = ""

    ''' <summary>変換元のドキュメントファイルから作成した HTML ファイル</summary>
    ''' <remarks></remarks>
    Private m_strHtmlFile As String = ""

    ''' <summary>HTML変換処理時のワークフォルダーのパス</summary>
    ''' <remarks></remarks>
    Private m_strWorkPath As String = ""

    ''' <summary>OLEが存在するか否か</summary>
    ''' <remarks></remarks>
    Private m_blnExistOLE As Boolean = False

    ''' <summary>文書内の文章</summary>
    ''' <remarks></remarks>
    Private m_strText As String = ""

    ''' <summary>ドキュメント変換時の例外 </summary>
    ''' <remarks></remarks>
    Private m_exConvert As Exception = Nothing

    ''' <summary>使用超時了</summary>
    ''' <remarks></remarks>
    Private m_blnTimeOut As Boolean = False

    ''' <summary>存在发明专利的关键字。</summary>
    ''' <remarks></remarks>
    Private m_blnExistTokkyoWord As Boolean = False

    ''' <summary>存在实用新型的关键字。</summary>
    ''' <remarks></remarks>
    Private m_blnExistJitsuyoWord As Boolean = False

    ''' <summary>存在PCT的关键字。</summary>
    ''' <remarks></remarks>
    Private m_blnExistPCTWord As Boolean = False

    ''' <summary>计算存在非PCT文档的关键字。</summary>
    ''' <remarks></remarks>
    Private m_blnExistNonPCTWord As Boolean = False

    ''' <summary>在文档中，有一个申请人的关键字。</summary>
    ''' <remarks></remarks>
    Private m_blnExistApplicationDoc As Boolean = False

    ''' <summary>规范在文档中存在一个关键字文件。</summary>
    ''' <remarks></remarks>
    Private m_blnExistSpecificationDoc As Boolean = False

    ''' <summary>索赔是文档中关键字现在。</summary>
    ''' <remarks></remarks>
    Private m_blnExistClaimDoc As Boolean = False

    ''' <summary>在文档中存在一个摘要的关键字。</summary>
    ''' <remarks></remarks>
    Private m_blnExistSummaryDoc As Boolean = False

    ''' <summary>一个文档中的数字是现有的。</summary>
    ''' <remarks></remarks>
    Private m_blnExistFigureDoc As Boolean = False

    ''' <summary>
    ''' 文档名
    ''' 键值：PROJECT_TYPE（项目类型）+"\t"+CASE_NO（案件编号）
    ''' 值：ON(有，需要文档数据)/OFF(没有，不需要文档数据)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_htDocName As Hashtable

    ''' <summary>
    ''' 文档表格里的 form 名
    ''' 键值：PROJECT_TYPE（项目类型）+"\t"+CASE_NO（案件编号）
    ''' 值：form 名
    ''' </summary>
    ''' <remarks></remarks>
    Private m_htFormName As Hashtable

    ''' <summary>
    ''' 文档情報の項目名
    ''' 键值：PROJECT_TYPE（项目类型）+"\t"+CASE_NO（案件编号）+"\t"+LANGUAGE（语言类型）+"\t"+DOC_ID（文档ID）
    ''' 值：文档情報的项目名
    ''' </summary>
    ''' <remarks></remarks>
    Private m_htItemName As Hashtable

    ''' <summary>原始的文本本身</summary>
    ''' <remarks></remarks>
    Private m_strOriginalText As String

    ''' <summary>是否显示等待消息</summary>
    ''' <remarks></remarks>
    Private m_blnShowWaitMsg As Boolean = True

    ''' <summary>是否需要图片</summary>
    ''' <remarks></remarks>
    Private m_blnReqImages As Boolean = True

    ''' <summary>是否每个文档文本需要（而不是原始的文本）</summary>
    ''' <remarks></remarks>
    Private m_blnReqEachDocText As Boolean = True

    ''' <summary>是否将图像转换为PNG格式（发明内容摘要中使用JPG）</summary>
    ''' <remarks></remarks>
    Private m_blnConvImageFormat As Boolean = True

    ''' <summary>等待消息窗体</summary>
    ''' <remarks></remarks>
    Private m_frmWait As frmWait_CW = Nothing

    ''' <summary>数据检查（警告信息）处理类</summary>
    ''' <remarks></remarks>
    Private m_dtc As DataCheck = Nothing

    ''' <summary>图像的列表，从文件中的文本，本身</summary>
    ''' <remarks></remarks>
    Private m_lstDocImg As List(Of PSDocImage)

    ''' <summary>申请书的文本，而不从文件中文本本身</summary>
    ''' <remarks></remarks>
    Private m_strApplicationText As String = ""

    ''' <summary>说明书的文本，而不从文件中文本本身</summary>
    ''' <remarks></remarks>
    Private m_strSpecificationText As String = ""

    ''' <summary>权利要求的文本，而不从文件中文本本身</summary>
    ''' <remarks></remarks>
    Private m_strClaimText As String = ""

    ''' <summary>摘要的文本，而不从文件中文本本身</summary>
    ''' <remarks></remarks>
    Private m_strSummaryText As String = ""

    ''' <summary>发明内容摘要附图的文本，而不从文件中文本本身</summary>
    ''' <remarks></remarks>
    Private m_strFigureText As String = ""

    ''' <summary>在说明书部分的摘要以下的文本，而不从文件中文本本身</summary>
    ''' <remarks></remarks>
    Private m_strSummaryFigText As String = ""

    ''' <summary>专利名</summary>
    ''' <remarks></remarks>
    Private m_strPatentName As String = ""

    ''' <summary>专利文档号</summary>
    ''' <remarks></remarks>
    Private m_strDocumentNo As String = ""

    ''' <summary>加载单一的文档为申请書（発明の明細書ファイル）</summary>
    ''' <remarks></remarks>
    Private m_blnLoadAsApplication As Boolean = False

    ''' <summary>附图图像列表</summary>
    ''' <remarks></remarks>
    Private m_lstImgFigure As List(Of DocDataImage)

    ''' <summary>表格等图像列表</summary>
    ''' <remarks></remarks>
    Private m_lstImgTableEtc As List(Of DocDataImage)

    ''' <summary>保存临时图像文件名（线程用）</summary>
    ''' <remarks></remarks>
    Private m_strImgFile_Th As String

    ''' <summary>保存临时图像文件（线程用）</summary>
    ''' <remarks></remarks>
    Private m_lstTmpImg_Th As List(Of clsUtil_CW.TempFile)

    ''' <summary>在Word文档的注解是有的</summary>
    ''' <remarks></remarks>
    Private m_blnExistWordComment As Boolean = False

    ''' <summary>有一个TextBox中的Word文档作为一个图形</summary>
    ''' <remarks></remarks>
    Private m_blnExistWordTextBox As Boolean = False

    ''' <summary>是否签字附图信息的正确性</summary>
    ''' <remarks></remarks>
    Private m_blnCheckFigImgID As Boolean = False

    ''' <summary>有了签字附图和图面比较的结果</summary>
    ''' <remarks></remarks>
    Private m_fdc As FigureDocCheckForN = Nothing

    ''' <summary>WebBrowserを作成済みか否か</summary>
    ''' <remarks></remarks>
    Private m_blnLoaded As Boolean = False

    ''' <summary>WebBrowserの制御</summary>
    ''' <remarks></remarks>
    Private wbCtrl As PatStoryCommon.WebBrowserController

    ''' <summary>HTML解析用のWebBrowser</summary>
    ''' <remarks></remarks>
    Private wb As WebBrowser

    ''' <summary>等待窗体拥有者</summary>
    ''' <remarks></remarks>
    Private m_frmOwner As Form = Nothing

    ''' <summary>PDF内の画像の情報構造体</summary>
    ''' <remarks></remarks>
    Private Structure PDF_IMAGE_INFO
        ''' <summary>画像タグ</summary>
        Public ImageTag As String

        ''' <summary>画像領域</summary>
        Public ImageRect As RectangleF

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strImgTag">画像タグ</param>
        ''' <param name="recImg">画像領域</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strImgTag As String, ByVal recImg As RectangleF)
            ImageTag = strImgTag
            ImageRect = recImg
        End Sub
    End Structure

    ''' <summary>
    ''' 画像情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure IMAGE_INFO
        ''' <summary>画像の種別</summary>
        ''' <remarks></remarks>
        Public Type As PSDocImage.IMAGE_TYPE

        ''' <summary>画像番号（自由形式）</summary>
        ''' <remarks></remarks>
        Public No As String

        ''' <summary>画像ファイル名</summary>
        ''' <remarks></remarks>
        Public ImageFile As String

        ''' <summary>
        ''' 画像情報オブジェクト作成
        ''' </summary>
        ''' <param name="typ">画像種別</param>
        ''' <param name="strNo">画像番号</param>
        ''' <param name="strImageFile">画像ファイル</param>
        ''' <remarks></remarks>
        Public Sub New(typ As PSDocImage.IMAGE_TYPE, ByVal strNo As String, ByVal strImageFile As String)
            ' IMAGE_INFO is a value type, so List.Contains in GetImageList compares all three
            ' fields. Two entries are equal only when type, number and file all match.
            Type = typ
            No = strNo
            ImageFile = strImageFile
        End Sub
    End Structure

    ''' <summary>
    ''' Holds one image found in the document: its position type, its number text and a temporary
    ''' image copy that later becomes an ImageInfo. The file-based constructor normalizes the image
    ''' when the object is built. The other constructor takes an already prepared temp file.
    ''' GetImageListOnXML compares instances by reference, so reusing the same object avoids a
    ''' duplicate list entry.
    ''' </summary>
    Public Class PSDocImage
        ''' <summary>画像の種別</summary>
        ''' <remarks></remarks>
        Private m_imgType As IMAGE_TYPE

        ''' <summary>画像ファイル番号</summary>
        ''' <remarks></remarks>
        Private m_strFileID As String

        ''' <summary>ローカルファイル名</summary>
        ''' <remarks></remarks>
        Private m_strLocalFileName As String = ""

        ''' <summary>画像番号（自由形式）</summary>
        ''' <remarks></remarks>
        Private m_strImageNo As String

        ''' <summary>一時ファイル（読込みに回すファイル）</summary>
        ''' <remarks></remarks>
        Private m_tmpFile As clsUtil_CW.TempFile

        ''' <summary>文書ID</summary>
        ''' <remarks></remarks>
        Private m_strDocID As String = ""

        ''' <summary>オリジナルの画像サイズ</summary>
        ''' <remarks></remarks>
        Private m_sizOrgImg As Size = Size.Empty

        ''' <summary>縮小後の画像サイズ</summary>
        ''' <remarks></remarks>
        Private m_sizImg As Size = Size.Empty

        ''' <summary>縮小したか否か</summary>
        ''' <remarks></remarks>
        Private m_blnShrunk As Boolean = False

        ''' <summary>文書内での位置種別</summary>
        ''' <remarks></remarks>
        Public Enum IMAGE_TYPE
            ''' <summary>図</summary>
            ''' <remarks></remarks>
            Figure

            ''' <summary>表</summary>
            ''' <remarks></remarks>
            Table

            ''' <summary>化学式</summary>
            ''' <remarks></remarks>
            Chem

            ''' <summary>数式</summary>
            ''' <remarks></remarks>
            Math

            ''' <summary>数式(公式)</summary>
            ''' <remarks></remarks>
            Math2

            ''' <summary>不明</summary>
            ''' <remarks></remarks>
            Unknown
        End Enum

        ''' <summary>図情報オブジェクト生成</summary>
        ''' <param name="imgType">画像タイプ</param>
        ''' <param name="strFileID">図ファイルID</param>
        ''' <param name="strFileName">ファイル名</param>
        ''' <param name="strImageNo">画像番号</param>
        ''' <remarks></remarks>
        Public Sub New(imgType As IMAGE_TYPE, strFileID As String, strFileName As String, strImageNo As String)
            Dim strExt As String
            Dim tmpImg As clsUtil_CW.TempFile = Nothing

            m_imgType = imgType
            m_strFileID = strFileID
            m_strImageNo = Trim(strImageNo)

            ' GetTempImageFile returns Nothing when the path is empty or the file is missing.
            ' TempFile then stays Nothing and LocalFileName stays empty, and callers use that to
            ' drop the image.
            m_tmpFile = GetTempImageFile(strFileName)
            If m_tmpFile IsNot Nothing Then
                ' The extension comes from the format of the normalized temp file. Any format
                ' other than GIF or JPEG is written again as PNG into a second temp file.
                Using dblImg As New Bitmap(m_tmpFile.FileName)
                    If dblImg.RawFormat.Equals(ImageFormat.Gif) Then
                        strExt = ".gif"
                    ElseIf dblImg.RawFormat.Equals(ImageFormat.Jpeg) Then
                        strExt = ".jpg"
                    Else
                        ' ＰＮＧで出力
                        tmpImg = New clsUtil_CW.TempFile("", False)
                        dblImg.Save(tmpImg.FileName, ImageFormat.Png)
                        strExt = ".png"
                    End If
                End Using

                ' When a PNG copy was made, the first temp file is disposed and the object keeps
                ' only the copy, so each instance holds a single temp file.
                If tmpImg IsNot Nothing Then
                    m_tmpFile.Dispose()
                    m_tmpFile = tmpImg
                End If
                ' Example: FileID img_0003 with a PNG copy gives LocalFileName img_0003.png. That
                ' name is written into the src of the IMG template and is what SaveTableEtcImage
                ' searches for.
                m_strLocalFileName = strFileID + strExt
            End If
        End Sub

        ''' <summary>図情報オブジェクト生成</summary>
        ''' <param name="imgType">画像タイプ</param>
        ''' <param name="strLocalFileName">画像ファイル名</param>
        ''' <param name="tmpFile">一時ファイル</param>
        ''' <param name="strImageNo">画像番号</param>
        ''' <remarks></remarks>
        Public Sub New(imgType As IMAGE_TYPE, strLocalFileName As String, tmpFile As clsUtil_CW.TempFile, strImageNo As String)
            ' Takes a temp file prepared elsewhere, such as a TIFF page; no resizing or format
            ' check happens here. FileID comes from the local name, so img_0000.png gives
            ' img_0000, the key GetImageListOnXML uses with Find.
            m_imgType = imgType
            m_strLocalFileName = strLocalFileName
            m_strFileID = System.IO.Path.GetFileNameWithoutExtension(strLocalFileName)
            m_strImageNo = Trim(strImageNo)
            m_tmpFile = tmpFile
        End Sub

        ''' <summary>ローカルファイル名プロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LocalFileName As String
            Get
                Return m_strLocalFileName
            End Get
        End Property

        ''' <summary>画像番号プロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageNo As String
            Get
                Return m_strImageNo
            End Get
        End Property

        ''' <summary>一時ファイルプロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TempFile As clsUtil_CW.TempFile
            Get
                Return m_tmpFile
            End Get
        End Property

        ''' <summary>画像種別プロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageType As IMAGE_TYPE
            Get
                Return m_imgType
            End Get
        End Property

        ''' <summary>文書ID</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DocID() As String
            Get
                Return m_strDocID
            End Get
            Set(value As String)
                m_strDocID = value
            End Set
        End Property

        ''' <summary>ファイルIDプロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FileID As String
            Get
                Return m_strFileID
            End Get
        End Property

        ''' <summary>縮小した画像か否かを返します。</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsShrunkImage As Boolean
            Get
                Return m_blnShrunk
            End Get
        End Property

        ''' <summary>オリジナルのサイズを返します。</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OriginalImageSize As Size
            Get
                Return m_sizOrgImg
            End Get
        End Property

        ''' <summary>
        ''' 一時画像ファイルを作成します。
        ''' </summary>
        ''' <param name="strImage">ファイル名</param>
        ''' <returns>新規作成したTempFileオブジェクト</returns>
        ''' <remarks></remarks>
        Private Function GetTempImageFile(strImage As String) As clsUtil_CW.TempFile
            Dim tmpImg As clsUtil_CW.TempFile = Nothing

            ' Only an existing file is read. Any other input returns Nothing and leaves the size
            ' fields at Size.Empty and the shrunk flag False.
            If strImage <> "" AndAlso _
              IO.File.Exists(strImage) = True Then

                Using dblImg As New Bitmap(strImage)
                    ' Transparent pixels are turned white before anything is measured, so the size
                    ' check and the saved PNG both use the flattened image.
                    Using dblConv As Bitmap = ConvTransparentToWhite(dblImg, False)
                        m_sizOrgImg = dblConv.Size
                        ' The shrunk flag records whether the original size fails the check made
                        ' with True. SaveFigureTempImage and SaveTableEtcTempImage warn with
                        ' OriginalImageSize when this flag is set.
                        m_blnShrunk = Not (IsWithIn400dpi(m_sizOrgImg, True))

                        ' ShrinkImage with zero targets runs on every image. The result is checked
                        ' again with the False variant, and an image that fails that check is
                        ' turned 270 degrees before it is saved.
                        Using dblShr As Bitmap = ShrinkImage(dblConv, 0, 0)
                            m_sizImg = dblShr.Size

                            If IsWithIn400dpi(m_sizImg, False) = False Then
                                dblShr.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            End If

                            ' 透過背景色は白に置き換え、ＰＮＧ出力
                            tmpImg = New clsUtil_CW.TempFile("", False)
                            ' The temp copy is always written as PNG, whatever the source format.
                            dblShr.Save(tmpImg.FileName, ImageFormat.Png)
                        End Using

                    End Using

                End Using
            End If

            Return tmpImg
        End Function
    End Class

    ''' <summary>
    ''' PDF内の画像の情報を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class PDFImageInfo
        ''' <summary>画像タグ</summary>
        ''' <remarks></remarks>
        Private m_strImgTag As String = ""

        ''' <summary>画像の領域</summary>
        ''' <remarks></remarks>
        Private m_recArea As RectangleF

        ''' <summary>画像のファイル</summary>
        ''' <remarks></remarks>
        Private m_strImgFile As String = ""

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="strImgTag">画像タグ</param>
        ''' <param name="recArea">画像の領域</param>
        ''' <param name="strImgFile">画像のファイル</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal strImgTag As String, ByVal recArea As RectangleF, _
                        ByVal strImgFile As String)

            m_strImgTag = strImgTag
            m_recArea = recArea
            m_strImgFile = strImgFile
        End Sub

        ''' <summary>画像タグ プロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageTag() As String
            Get
                Return m_strImgTag
            End Get
        End Property

        ''' <summary>画像の領域プロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Area() As RectangleF
            Get
                Return m_recArea
            End Get
        End Property

        ''' <summary>画像のファイル プロパティー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ImageFile() As String
            Get
                Return m_strImgFile
            End Get
        End Property

        ''' <summary>
        ''' 要素の座標の近さの判定
        ''' </summary>
        ''' <param name="inf">比較する画像情報</param>
        ''' <returns>真偽値</returns>
        ''' <remarks></remarks>
        Public Function IsSequentialImage(ByVal inf As PDFImageInfo) As Boolean
            ' Two areas count as one image cut into pieces when their left edges and widths agree
            ' within the NearlyEqual tolerance and one area's bottom edge meets the other's top
            ' edge, in either order. Example: (10,20,100,50) and (10.5,70.8,100,30) differ by 0.5
            ' in X and 0 in width, and 20+50=70 against 70.8 is within tolerance, so the result is
            ' True.
            If NearlyEqual(m_recArea.X, inf.Area.X) Then
                If NearlyEqual(m_recArea.Width, inf.Area.Width) Then
                    If NearlyEqual(m_recArea.Y + m_recArea.Height, inf.Area.Y) OrElse _
                      NearlyEqual(inf.Area.Y + inf.Area.Height, m_recArea.Y) Then
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' 要素の座標の近さの判定
        ''' </summary>
        ''' <param name="sng1">座標１</param>
        ''' <param name="sng2">座標２</param>
        ''' <returns>真偽値</returns>
        ''' <remarks></remarks>
        Private Function NearlyEqual(ByVal sng1 As Single, ByVal sng2 As Single) As Boolean
            ' The tolerance is strictly below 1.1 units: a difference of 1.0 passes and a
            ' difference of 1.1 does not.
            Return (Math.Abs(sng1 - sng2) < 1.1F)
        End Function

    End Class
#End Region

#Region "設定"
    ''' <summary>
    ''' PDFのページを画像化するツールを確認済みか否か
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_blnConfirmedAvailablePDFPageToImg As Boolean = False

    ''' <summary>
    ''' GhostScriptのパス
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_strGSExePath As String = ""
#End Region

#Region "コンストラクタ、デストラクタ"
    ''' <summary>コンストラクター</summary>
    ''' <remarks></remarks>
    Public Sub New(Optional blnCheckFigImgID As Boolean = False)
        InitializeComponent()

        '--- 入力されたデータのチェックを行うかを取得
        m_blnCheckFigImgID = blnCheckFigImgID

        ' The registry lookup runs once per process because both the flag and the found path are
        ' Shared. Later instances reuse m_strGSExePath even when it is empty.
        If m_blnConfirmedAvailablePDFPageToImg = False Then
            '--- PDFファイルを画像化するツールのレジストリ取得
            ConfirmAvailablePDFPageToImg()
        End If
    End Sub
#End Region

#Region "プロパティー"
    ''' <summary>図の一覧プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DocImageList As List(Of PSDocImage)
        Get
            ' SetInit replaces this list on every load, so a reference kept from an earlier call
            ' still points at the earlier images.
            Return m_lstDocImg
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OriginalText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            ' Every text property goes through GetDocText, so underline tags are stripped on read
            ' unless the caller passes False. The stored text itself keeps them.
            Return GetDocText(m_strOriginalText, blnRemoveUnderLine)
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ApplicationText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strApplicationText, blnRemoveUnderLine)
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SpecificationText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strSpecificationText, blnRemoveUnderLine)
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClaimText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strClaimText, blnRemoveUnderLine)
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SummaryText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strSummaryText, blnRemoveUnderLine)
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FigureText() As String
        Get
            ' FigureText and SummaryFigText take no argument, so they always drop underline tags.
            Return GetDocText(m_strFigureText)
        End Get
    End Property

    ''' <summary>文書のテキストプロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SummaryFigText() As String
        Get
            Return GetDocText(m_strSummaryFigText)
        End Get
    End Property

    ''' <summary>専利名プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PatentName() As String
        Get
            Return m_strPatentName
        End Get
    End Property

    ''' <summary>専利文書番号プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DocumentNo() As String
        Get
            Return m_strDocumentNo
        End Get
    End Property

    ''' <summary>専利情報 プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PatentInfo() As String
        Get
            ' Joins the document number and the patent name with a full-width slash and skips
            ' whichever is empty. Example: number A1 and name Foo give A1／Foo. Only a name gives
            ' Foo, and both empty gives an empty string.
            Dim strInfo As String = ""

            If m_strDocumentNo <> "" Then strInfo = m_strDocumentNo
            If m_strPatentName <> "" Then
                If strInfo <> "" Then strInfo += "／"
                strInfo += m_strPatentName
            End If

            Return strInfo
        End Get
    End Property

    ''' <summary>附图图像列表プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FigureImgList As List(Of DocDataImage)
        Get
            Return m_lstImgFigure
        End Get
    End Property

    ''' <summary>表格等图像列表プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TableEtcImgList As List(Of DocDataImage)
        Get
            Return m_lstImgTableEtc
        End Get
    End Property

    ''' <summary>签字附图和图面的结果检查プロパティー</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FigureDocCheckResult As FigureDocCheckForN
        Get
            Return m_fdc
        End Get
        Set(value As FigureDocCheckForN)
            m_fdc = value
        End Set
    End Property
#End Region

#Region "Public処理"
    ''' <summary>
    ''' ファイルからテキストを取得
    ''' </summary>
    ''' <param name="strFile">ファイル名</param>
    ''' <param name="blnReqImages">画像を取得するか否か（デフォルト：Ｔｒｕｅ）</param>
    ''' <param name="blnReqEachDocText">ドキュメントから取得したテキストの取得</param>
    ''' <param name="dtc">データチェック情報</param>
    ''' <remarks></remarks>
    Public Sub GetDocData(ByVal strFile As String, _
                          Optional ByVal blnReqImages As Boolean = True, _
                          Optional ByVal blnReqEachDocText As Boolean = True, _
                          Optional ByVal dtc As DataCheck = Nothing, _
                          Optional blnShowWaitMsg As Boolean = False, _
                          Optional blnLoadAsApplication As Boolean = False, _
                          Optional blnConvImageFormat As Boolean = True)
        ' Same as the overload below, with no owner form for the wait window.
        GetDocData(Nothing, strFile, blnReqImages, blnReqEachDocText, dtc, blnShowWaitMsg, blnLoadAsApplication, blnConvImageFormat)
    End Sub

    ''' <summary>
    ''' ファイルからテキストを取得
    ''' </summary>
    ''' <param name="frmOwner">等待窗体拥有者</param>
    ''' <param name="strFile">ファイル名</param>
    ''' <param name="blnReqImages">画像を取得するか否か（デフォルト：Ｔｒｕｅ）</param>
    ''' <param name="blnReqEachDocText">ドキュメントから取得したテキストの取得</param>
    ''' <param name="dtc">データチェック情報</param>
    ''' <remarks></remarks>
    Public Sub GetDocData(ByVal frmOwner As Form, _
                          ByVal strFile As String, _
                          Optional ByVal blnReqImages As Boolean = True, _
                          Optional ByVal blnReqEachDocText As Boolean = True, _
                          Optional ByVal dtc As DataCheck = Nothing, _
                          Optional blnShowWaitMsg As Boolean = False, _
                          Optional blnLoadAsApplication As Boolean = False, _
                          Optional blnConvImageFormat As Boolean = True)

        ' SetInit clears every result field first, so the properties only reflect the most recent
        ' call.
        SetInit(frmOwner, blnReqImages, blnReqEachDocText, dtc, blnShowWaitMsg, blnLoadAsApplication, blnConvImageFormat)

        ' The extension is lowercased before matching, so .DOCX and .docx take the same path. A
        ' file with no extension or an unknown one is read as UTF-8 text.
        Dim strExt As String = LCase(System.IO.Path.GetExtension(strFile))

        Select Case strExt
            Case LCase(".doc"), LCase(".docx"), LCase(".docm")
                ' IsAvailableWordFileExt decides whether Word handles this extension. When it does
                ' not, the file is still read, but as plain text.
                If IsAvailableWordFileExt(strExt) = True Then
                    GetDataFromDocFile(strFile)
                Else
                    ' 拡張子が doc, docx, docm だが Word で扱えない場合
                    ' はテキストファイルとして処理する
                    GetDataFromTextFile(strFile)
                End If

            Case LCase(".html"), LCase(".htm")
                GetDataFromHtml(strFile)

            Case LCase(".xml")
                GetDataFromXml(strFile)

            Case Else
                GetDataFromTextFile(strFile)
        End Select
    End Sub

    ''' <summary>
    ''' テキストから内容を取得
    ''' </summary>
    ''' <param name="strText">テキスト</param>
    ''' <remarks></remarks>
    Public Sub GetDocDataFromText(ByVal strText As String)
        ' Uses the default settings: images and per-section text requested, no data check and no
        ' wait window. No file is read, so the given text goes straight to the section parser.
        SetInit(Nothing, True, True, Nothing, False, False, True)
        GetDataFromText(strText)
    End Sub
#End Region

#Region "Private処理"
    ''' <summary>
    ''' タイマーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tim_Tick(sender As Object, e As System.EventArgs) Handles tim.Tick
        ' The timer fires once. Stopping it here and setting the flag ends the polling loop in
        ' GetDataFromHtml or GetDataFromXml, which throws when it sees the flag.
        tim.Stop()
        m_blnTimeOut = True
    End Sub

    ''' <summary>初期設定</summary>
    ''' <remarks></remarks>
    Private Sub SetInit(Optional ByVal frmOwner As Form = Nothing, Optional ByVal blnReqImages As Boolean = True, Optional ByVal blnReqEachDocText As Boolean = True, Optional ByVal dtc As DataCheck = Nothing, Optional blnShowWaitMsg As Boolean = False, Optional blnLoadAsApplication As Boolean = False, Optional blnConvImageFormat As Boolean = True)
        ' Resets every per-load field so one instance can load several files in turn. Without
        ' this, the OLE flag and the Word comment and text box flags would carry over into the
        ' next file's processing and warnings.
        m_blnShowWaitMsg = blnShowWaitMsg
        m_blnReqImages = blnReqImages
        m_blnConvImageFormat = blnConvImageFormat
        m_blnLoadAsApplication = blnLoadAsApplication
        m_frmOwner = frmOwner

        m_strOriginalText = ""
        m_strApplicationText = ""
        m_strSpecificationText = ""
        m_strClaimText = ""
        m_strSummaryText = ""
        m_strFigureText = ""
        m_strSummaryFigText = ""
        m_strPatentName = ""
        m_strDocumentNo = ""
        m_blnReqEachDocText = blnReqEachDocText
        m_dtc = dtc
        m_lstDocImg = New List(Of PSDocImage)
        m_htDocName = New Hashtable
        m_htFormName = New Hashtable
        m_htItemName = New Hashtable
        m_lstImgFigure = New List(Of DocDataImage)
        m_lstImgTableEtc = New List(Of DocDataImage)
        m_blnExistWordComment = False
        m_blnExistWordTextBox = False
        m_blnExistApplicationDoc = False
        m_blnExistSpecificationDoc = False
        m_blnExistClaimDoc = False
        m_blnExistSummaryDoc = False
        m_blnExistFigureDoc = False
        m_fdc = Nothing

        m_strWorkPath = ""
        m_blnExistOLE = False

        ' The WebBrowser is created only on the first load and stays docked in this form for later
        ' loads. The controller is set to disable scripts in loaded pages.
        If m_blnLoaded = False Then
            wb = New WebBrowser()
            wb.ScriptErrorsSuppressed = True
            wb.TabStop = False
            wb.Dock = DockStyle.Fill
            Controls.Add(wb)
            wbCtrl = New PatStoryCommon.WebBrowserController(wb)
            wbCtrl.DlControl = PatStoryCommon.WebBrowserController.DLCTL.NO_SCRIPTS
            m_blnLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' テキストからテキストの内容に対する処理
    ''' </summary>
    ''' <param name="strText">テキスト</param>
    ''' <remarks></remarks>
    Private Sub GetDataFromText(ByVal strText As String)

        Dim drw() As DataRow
        Dim lst() As String
        Dim blnDummy As Boolean
        Dim blnNecessary As Boolean
        Dim drwImg As PSDocImage
        Dim intCnt2 As Integer
        Dim intPos As Integer
        Dim mcFig As Match
        Dim mc As Match
        Dim mcFigs As MatchCollection
        Dim strTemp As String
        Dim strDocID As String
        Dim strData As String
        Dim strTitle As String
        Dim strInformation As String
        Dim strDocNo As String
        Dim strItem As String
        Dim strKey As String
        Dim strList As String
        Dim strPattern As String
        Dim blnCheckImage2 As Boolean
        Dim lstTemp As List(Of PSDocImage)
        Dim strSpecificationText As String
        Dim intCnt As Integer
        Dim strWhere As String
        Dim tkFig As FigureDocCheckForN
        Dim strHtml As String
        Dim patTitle As PatentDocID
        Dim lstKeys As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))

        ' Only underline, superscript/subscript and image tags carry meaning in the incoming text.
        ' Results go into the m_str…Text fields, the image lists and, when a DataCheck was given,
        ' its warnings. strDocNo stays empty unless the document-number pattern matches.
        blnDummy = False
        strDocNo = ""

        ' 下線、上付き・下付き、画像以外のタグを除去
        strText = Regex.Replace("" & strText, "[－\-]{5,}", "")
        ' Underline, superscript/subscript and image tags are wrapped in quadruple braces, every
        ' other tag is deleted, remaining angle brackets are escaped, and then the braces become
        ' angle brackets again. Example: '<u>a</u> <b>x</b> 1<2' becomes '<u>a</u> x 1&lt;2'.
        strText = Regex.Replace("" & strText, "<(/?u)>", "{{{{$1}}}}", RegexOptions.IgnoreCase)
        strText = Regex.Replace("" & strText, "<(/?su[pb])>", "{{{{$1}}}}", RegexOptions.IgnoreCase)
        strText = Regex.Replace("" & strText, "<(img[^>]*)>", "{{{{$1}}}}", RegexOptions.IgnoreCase)
        ' These two patterns delete closing tags, comments and declarations, then opening tags
        ' made of letters and spaces with an optional = part. A '<' followed by a digit is not
        ' matched here and is escaped below.
        strText = Regex.Replace("" & strText, "<[/!][^>]+>", "")
        strText = Regex.Replace("" & strText, "<[A-Za-z\s]+(=[^>]+)?>", "")
        strText = Replace(strText, "<", "&lt;")
        strText = Replace(strText, ">", "&gt;")
        strText = Replace(strText, "{{{{", "<")
        strText = Replace(strText, "}}}}", ">")

        ' OriginalText keeps the image tags and the whole document. Only the dummy item label is
        ' removed, and line ends become LF before RemoveIntervalNewLine and TrimMultiLine are
        ' applied.
        m_strOriginalText = TrimMultiLine(RemoveIntervalNewLine(ConvCrLfToLf(Replace(strText, DUMMY_APP_ITEM, "")), False))

        ' The section split below runs only when per-section text is requested. Otherwise only
        ' OriginalText and the final warnings are produced.
        If m_blnReqEachDocText = True Then
            ' 画像タグの除去
            strText = Regex.Replace("" & strText, "<img[^>]*>", "")

            ' The img removal just above is case-sensitive. Lowercase img tags are removed, but
            ' uppercase IMG tags stay, such as those written from the image template in
            ' GetImageList and GetImageListOnXML. SaveTableEtcImage later uses those tags to find
            ' images in each section.
            strText = ConvCrLfToLf(strText)

            ' A parenthesised number before a bracketed label is dropped, so '(12) 【X】' becomes
            ' '【X】' and the label patterns see the bracket directly.
            strText = Regex.Replace("" & strText, "\(\d+\)[ 　\t]*【", "【")

            ' 说明书の次の行から専利名を取得
            strTemp = strText
            ' The patent name comes from the line after a line starting with 说明书, skipping blank
            ' lines. The name line must contain no whitespace at all, because Dummy2 has to run to
            ' the newline. Lines where 摘要 or 附图 follows 说明书 are skipped. When several lines
            ' qualify, the last one wins because each match overwrites the field. Example:
            ' '说明书\n\n一种装置\n' gives 一种装置.
            strPattern = "((^|\n)\s*说\s*明\s*书)(?<Dummy1>[^\n]*)(\n+)(\s*\n)*(?<Dummy2>[^\s]*)(\n+)"
            mcFigs = Regex.Matches("" & strTemp, strPattern)

            For Each mcFig In mcFigs
                If Regex.Match("" & mcFig.Groups("Dummy1").Value,
                                    "(\s*摘\s*要)|(\s*附\s*图)").Success = False Then
                    m_strPatentName = mcFig.Groups("Dummy2").Value
                End If
            Next

            ' 文档編号取得
            strTemp = strText
            ' The raw number is the text after the document-number keyword, up to the next 【 or
            ' line end. Each colon followed by whitespace is removed. Example: a keyword followed
            ' by ': 123' gives TITLE ': 123' and a result of '123'.
            strPattern = "(" & GetKeyWordPattern("APPLICATION", "DOCUMENT_NO", False) _
                        & ")(?<TITLE>[^【\n]+)"
            mcFig = Regex.Match("" & strTemp, strPattern)
            If mcFig.Success Then
                strDocNo = Regex.Replace("" & mcFig.Groups("TITLE").Value, ":\s", "")
            End If

            ' strTitle is the working copy that the section steps below edit and that is later
            ' split into sections. strText is not used again in this branch.
            strTitle = strText

            '--- 申請書部分
            strPattern = "(^|\n)\s*(?<ITEM>" _
                        & GetKeyWordPattern("APPLICATION", "DOC_APPLICATION", False) + ")\s*(\s|$)"
            ' Each section is tried twice. First its own heading keywords are tried, and that
            ' match passes the section's m_blnExist… flag to InsertDelimiter. Then the broader
            ' keyword set for the same document is tried, and that match passes the throwaway
            ' blnDummy instead.
            mcFig = Regex.Match("" & strTitle, strPattern)
            If mcFig.Success Then
                InsertDelimiter("APPLICATION", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, m_blnExistApplicationDoc, "")
            Else
                strPattern = "(^|\n)\s*(?<ITEM>" _
                                & GetKeyWordPattern("APPLICATION", "", False) _
                                & ")\s*(\s|$)"
                mcFig = Regex.Match("" & strTitle, strPattern)
                If mcFig.Success Then
                    InsertDelimiter("APPLICATION", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, blnDummy, "DOC_APPLICATION")
                End If
            End If

            '--- 权利要求书のデリミタを挿入
            strPattern = "(^|\n)\s*(?<ITEM>" _
                            & GetKeyWordPattern("CLAIM", "DOC_CLAIM", False) _
                            & "|.*?权\s*利\s*要\s*求\s*书([ 　\t]+?.+)?)\s*?(\n|$)"
            ' The claims heading matches a configured keyword or any whole line ending in 权利要求书,
            ' optionally followed on that line by whitespace and more text. The fallback pattern
            ' also accepts the keyword right after 【 and before 】.
            mcFig = Regex.Match("" & strTitle, strPattern)

            If mcFig.Success Then
                InsertDelimiter("CLAIM", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, m_blnExistClaimDoc, "DOC_CLAIM")
            Else
                strPattern = "(^|[\n【])\s*(?<ITEM>" _
                            & GetKeyWordPattern("CLAIM", "", False) _
                            & ")\s*([\s】]|$)"
                mcFig = Regex.Match("" & strTitle, strPattern)
                If mcFig.Success Then
                    InsertDelimiter("CLAIM", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, blnDummy, "DOC_CLAIM")
                End If
            End If

            '--- 说明书摘要のデリミタを挿入
            strPattern = "(^|\n)\s*(?<ITEM>" _
                            & GetKeyWordPattern("SUMMARY", "DOC_SUMMARY", False) _
                            & "|.*?说\s*明\s*书\s*摘\s*要([ 　\t]+?.+)?)\s*?(\n|$)"
            ' The abstract heading has the same shape as the claims step, keyed on 说明书摘要.
            mcFig = Regex.Match("" & strTitle, strPattern)

            If mcFig.Success Then
                InsertDelimiter("SUMMARY", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, m_blnExistSummaryDoc, "DOC_SUMMARY")
            Else
                strPattern = "(^|[\n【])\s*(?<ITEM>" _
                                & GetKeyWordPattern("SUMMARY", "", False) _
                                & ")\s*([\s】]|$)"
                mcFig = Regex.Match("" & strTitle, strPattern)
                If mcFig.Success Then
                    InsertDelimiter("SUMMARY", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, blnDummy, "DOC_SUMMARY")
                End If
            End If

            '--- 发明内容摘要附图処理
            strPattern = "(^|\n)\s*(?<ITEM>" _
                            & "摘\s*要\s*附\s*图|" _
                            & ".*?摘\s*要\s*附\s*图([ 　\t]+?.+)?)\s*?(\n|$)"
            ' The abstract-figure heading has no configured keywords. Only a line containing 摘要附图
            ' is recognised, and no exist flag is recorded for it.
            mcFig = Regex.Match("" & strTitle, strPattern)

            If mcFig.Success Then
                InsertDelimiter("SUMMARYFIG", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, blnDummy, "DOC_SUMMARYFIG")
            End If

            '--- 说明书附图（附图だけ）のデリミタを挿入
            strPattern = "(^|\n)\s*(?<ITEM>" _
                            & GetKeyWordPattern("FIGURE", "DOC_FIGURE", False) _
                            & "|.*?说\s*明\s*书\s*附\s*图([ 　\t]+?.+)?)\s*?(\n|$)"
            ' The figures heading is keyed on 说明书附图 or on the configured figure keywords.
            mcFig = Regex.Match("" & strTitle, strPattern)
            If mcFig.Success Then
                InsertDelimiter("FIGURE", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, m_blnExistFigureDoc, "DOC_FIGURE")
            Else
                ' Without a figures heading, the first 【图n…】 or 【第n图】 label followed, after tags
                ' or whitespace only, by an image tag gets a 【说明书附图】 line inserted before it. Only
                ' that first occurrence is changed (Replace with count 1), and the inserted label
                ' is passed to InsertDelimiter as the heading.
                mcFig = Regex.Match("" & strTitle, "【(图\d+[^】]*|第\d+[^】图]*图)】(<[^>]*>|\s)*?<img", RegexOptions.IgnoreCase)

                If mcFig.Success Then
                    strTemp = mcFig.Value
                    strKey = "【说明书附图】"
                    strTitle = Replace(strTitle, strTemp, strKey + vbLf + strTemp, 1, 1)
                    InsertDelimiter("FIGURE", "", strKey, True, Nothing, strTitle, m_blnExistFigureDoc, "")
                End If
            End If

            strSpecificationText = ""

            '--- 明細情報部分
            strPattern = "(^|\n)\s*(?<ITEM>.*?说\s*明\s*书([ 　\t]+?[^摘要附图\n]+)?)\s*?(\n|$)"
            ' The specification heading is tried last. Its pattern takes a whole line ending in
            ' 说明书, optionally followed by whitespace and text without the characters 摘, 要, 附 or 图.
            ' Lines such as 说明书摘要 and 说明书附图 are therefore not taken as the specification heading.
            mcFig = Regex.Match("" & strTitle, strPattern)
            If mcFig.Success Then
                InsertDelimiter("SPECIFICATION", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, m_blnExistSpecificationDoc, "DOC_SPECIFICATION")
            Else
                strPattern = "(^|[\n【])\s*(?<ITEM>" _
                                & GetKeyWordPattern("SPECIFICATION", "", False) _
                                & ")\s*([\s】]|$)"
                mcFig = Regex.Match("" & strTitle, strPattern)
                If mcFig.Success Then
                    InsertDelimiter("SPECIFICATION", "", mcFig.Groups("ITEM").Value, True, Nothing, strTitle, blnDummy, "DOC_SPECIFICATION")
                End If
            End If

            blnCheckImage2 = True

            '--- 文書ごとにテキストを取得
            lst = Split(strTitle, "＃＃＠DOCITEMDELIMITER＠＆＆")
            ' The text is split on the document delimiter marker. Each piece that starts with an
            ' item ID followed by the item ID and number markers is one section. Pieces without
            ' that prefix, such as text before the first heading, are skipped.
            For intCnt = 0 To lst.Length - 1
                strTitle = lst(intCnt)

                ' Group 1 is everything before the item ID marker, that is the section ID such as
                ' DOC_CLAIM. The whole prefix up to the item number marker is then cut off.
                strPattern = "^(.+)＠＠＃ITEMIDDELIMITER＃％％.*?％％＆ITEMNODELIMITER＃＠＠"
                mc = Regex.Match("" & strTitle, strPattern)
                If mc.Success Then
                    strItem = mc.Groups(1).Value
                    strTitle = Regex.Replace("" & strTitle, strPattern, "")

                    ' TITLEは除去して文書情報として取得
                    mcFig = Regex.Match("" & strTitle, "^.*" + Regex.Escape("＆＆％DOCTITLEDELIMITER＆＃＃") + "\s*")
                    ' When a title marker is present, everything up to it, plus trailing
                    ' whitespace, is the heading text. It is removed from the body and kept as
                    ' strInformation, which is put back in front of the stored section text.
                    If mcFig.Success Then
                        strTemp = mcFig.Value
                        strInformation = Replace(strTemp, "＆＆％DOCTITLEDELIMITER＆＃＃", "")
                        strTitle = Replace(strTitle, strTemp, "")
                    Else
                        strInformation = ""
                    End If

                    ' RemoveIntervalNewLine receives True only for the claims section.
                    strTitle = RemoveIntervalNewLine(strTitle, strItem = "DOC_CLAIM")
                    ' 半角スペース、全角スペースを前に持っている【】は前の空白を取り除く
                    strTitle = Regex.Replace("" & strTitle, "[ 　\t]+【", "【")

                    strInformation = TrimMultiLine(strInformation)
                    If strInformation <> "" Then strInformation += vbLf

                    ' A section whose text is already filled ends the whole loop. A second
                    ' application, claims, abstract, figures or abstract-figure section, and
                    ' everything after it, is therefore ignored. Specification pieces never stop
                    ' the loop; they are joined below.
                    Select Case strItem
                        Case "DOC_APPLICATION"
                            blnNecessary = (m_strApplicationText <> "")
                        Case "DOC_SPECIFICATION"
                            blnNecessary = False
                        Case "DOC_CLAIM"
                            blnNecessary = (m_strClaimText <> "")
                        Case "DOC_SUMMARY"
                            blnNecessary = (m_strSummaryText <> "")
                        Case "DOC_FIGURE"
                            blnNecessary = (m_strFigureText <> "")
                        Case "DOC_SUMMARYFIG"
                            blnNecessary = (m_strSummaryFigText <> "")
                        Case Else
                            blnNecessary = False
                    End Select
                    If blnNecessary = True Then Exit For

                    ' A section whose ID has no row in m_dtDocItem produces no stored text, no
                    ' images and no checks.
                    drw = m_dtDocItem.Select("ID " & ConvSQLChar_WhereEqual(strItem, False))

                    If drw.Length > 0 Then
                        strDocID = CStr(drw(0)("DOC_ID"))

                        strWhere = "DOC_ID " & ConvSQLChar_WhereEqual(strDocID, False)

                        ' For the application document, the keywords of the TITLE item are also
                        ' treated as its own.
                        If strDocID = "APPLICATION" Then
                            strWhere = strWhere & " OR " & _
                                         "ID " & ConvSQLChar_WhereEqual("TITLE", False)
                        End If

                        ' strList becomes a NOT IN clause of this document's own keywords, each
                        ' passed through ConvSQLChar and separated by commas. The next Select
                        ' picks keywords by the DOC_ID condition built with True that are not in
                        ' that list. Any of them found in the section adds a warning that the text
                        ' after it is ignored.
                        drw = m_dtDocKeyword.Select(strWhere)
                        strList = " NOT IN ("

                        For intCnt2 = 0 To drw.Length - 1
                            If intCnt2 > 0 Then strList = strList + ","
                            strList = strList + ConvSQLChar("" & drw(intCnt2)("KEYWORD"))
                        Next

                        strList = strList + ")"

                        drw = m_dtDocKeyword.Select("DOC_ID " & ConvSQLChar_WhereEqual(strDocID, True) & _
                                        " AND KEYWORD" & strList)
                        strPattern = "(" & GetKeyWordPattern(drw, False) & ")"

                        mcFig = Regex.Match("" & strTitle, strPattern)
                        If mcFig.Success AndAlso m_dtc IsNot Nothing Then
                            ' 他の文書の項目だったら、この項目以降の文章は無視されることを警告します。
                            m_dtc.AddWarn(strDocID, "",
                                        mcFig.Value, DataCheckWarn.CHECK_TYPE.Format, DataCheckWarn.MEDIUM_TYPE.Both, DataCheckWarn.WARN_TYPE.Others,
                                        GetStringFormat("因为{0}是其他文件的项目，该项目以后的文章可以忽略。", {mcFig.Value}),
                                        Nothing, Nothing, False)
                        End If

                        ' The heading text is put back in front of the body, and everything up to
                        ' and including the dummy item label is cut. Example: 'Head\n【ＤＵＭＭＹ】Body'
                        ' becomes 'Body'.
                        strData = strInformation + strTitle
                        intPos = InStr(strData, DUMMY_APP_ITEM)
                        If intPos > 0 Then
                            strData = Mid(strData, intPos + Len(DUMMY_APP_ITEM))
                        End If

                        Select Case strItem
                            Case "DOC_APPLICATION"
                                m_strApplicationText = strData

                            Case "DOC_SPECIFICATION"
                                ' Specification pieces are prepended: pieces P1 then P2 give P2 +
                                ' LF + P1.
                                If m_strSpecificationText <> "" Then
                                    m_strSpecificationText = vbLf + m_strSpecificationText
                                End If
                                m_strSpecificationText = strData + m_strSpecificationText

                                ' Table, chemical and formula images are filed under the section
                                ' whose text contains their IMG tag, so the image list is scanned
                                ' once for each such section.
                                SaveTableEtcImage("SPECIFICATION", strTitle)

                            Case "DOC_CLAIM"
                                m_strClaimText = strData
                                SaveTableEtcImage("CLAIM", strTitle)

                            Case "DOC_SUMMARY"
                                m_strSummaryText = strData
                                SaveTableEtcImage("SUMMARY", strTitle)

                            Case "DOC_FIGURE"
                                m_strFigureText = strData

                                ' The figure text itself is checked only when figure checking was
                                ' requested and no image was classified as a figure. The heading
                                ' text is cut from its start first, and the check result is kept
                                ' only when it finds a figure.
                                If m_blnCheckFigImgID Then
                                    '--- 図の画像がない場合、附图の文章から図の情報をチェックする
                                    If (m_lstDocImg.Exists(Function(x) x.ImageType = PSDocImage.IMAGE_TYPE.Figure)) = False Then
                                        strHtml = Regex.Replace("" & strData, "^\s*" + Regex.Escape(strInformation), "")
                                        tkFig = New FigureDocCheckForN(strHtml, m_blnReqImages)

                                        If tkFig.ExistFigure = True Then
                                            m_fdc = tkFig
                                        End If
                                    End If
                                End If

                            Case "DOC_SUMMARYFIG"
                                m_strSummaryFigText = strData
                        End Select

                        ' All image tags are removed, in any case, before the item check, and the
                        ' figures section skips that check.
                        strTitle = Regex.Replace("" & strTitle, "<img[^>]*>", "", RegexOptions.IgnoreCase)

                        If strDocID <> "FIGURE" Then
                            CheckAvailableItems(strDocID, strItem, Nothing, strTitle)
                        End If
                    End If

                    lstKeys.Add(New KeyValuePair(Of String, String)(strItem, strTitle))
                End If
            Next

            ' The document number goes through PatentDocID only when one was found; otherwise
            ' DocumentNo stays empty.
            If strDocNo <> "" Then
                patTitle = New PatentDocID(strDocNo, blnCheckImage2, False)
                m_strDocumentNo = patTitle.DocumentNo
            End If

            ' Figures are saved after all sections, in the order the image-listing method added
            ' them, whichever section held them.
            lstTemp = m_lstDocImg.FindAll(Function(x) x.ImageType = PSDocImage.IMAGE_TYPE.Figure)

            For Each drwImg In lstTemp
                SaveFigureTempImage(drwImg)
            Next

            If m_strSpecificationText = "" AndAlso strSpecificationText <> "" Then
                m_strSpecificationText = strSpecificationText
            End If
        End If

        ' The Word comment and text box flags are set while HTML is read. They are reported here
        ' once per load, and only when a DataCheck was passed in.
        If m_dtc IsNot Nothing Then
            If m_blnExistWordComment Then
                m_dtc.AddWarn("",
                               "",
                               "（在文档中）",
                               DataCheckWarn.CHECK_TYPE.Format,
                               DataCheckWarn.MEDIUM_TYPE.Both,
                               DataCheckWarn.WARN_TYPE.Others,
                               "在读取文档中存在Word的批注。" + ControlChars.NewLine + "(在读时时删除了批注。)",
                               Nothing, Nothing, False)
            End If

            If m_blnExistWordTextBox Then
                m_dtc.AddWarn("",
                               "",
                               "（在文档中）",
                               DataCheckWarn.CHECK_TYPE.Format,
                               DataCheckWarn.MEDIUM_TYPE.Both,
                               DataCheckWarn.WARN_TYPE.Others,
                               "在读取文档中存在包含文本的Word图形。" + ControlChars.NewLine + "（文本信息在读取时被删除。）",
                               Nothing, Nothing, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' PDF文件を画像に変換するツールの場所を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConfirmAvailablePDFPageToImg()
        Dim key As Microsoft.Win32.RegistryKey
        Dim key2 As Microsoft.Win32.RegistryKey
        Dim strToolExePath As String
        Dim strToolExePathKanji As String = ""
        Dim strToolExePathScript As String = ""
        Dim strToolLib As String
        Dim strToolGSExePath As String = ""

        '----------------------------------------------------------------
        '【レジストリからの読み込み】
        'レジストリキー設定の取得
        ' key     = この関数で使うレジストリへのキー
        ' strTool = サブキー名
        ' HKEY_LOCAL_MACHINE のレジストリキー "SOFTWARE\GPL Ghostscript" を参照します。
        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GS_REG_PATH_BASE)

        '下位にサブキーがあれば探索する
        If key IsNot Nothing Then
            'サブキーの数だけループ
            For Each strTool As String In key.GetSubKeyNames
                '下位のサブキー取得
                key2 = key.OpenSubKey(strTool)

                'フルパスの取得 (漢字版、通常版の順）
                strToolExePath = "" & DirectCast(key2.GetValue(GS_DLL_KEY), String)
                ' Each installed version subkey is read. A non-empty GS_DLL value counts as an
                ' install. A GS_LIB value containing "kanji" (any case) puts it in the kanji slot,
                ' otherwise in the plain slot. Within a slot, the last subkey enumerated wins.
                If strToolExePath <> "" Then
                    strToolLib = "" & DirectCast(key2.GetValue(GS_LIB_KEY), String)
                    If Regex.IsMatch("" & strToolLib,
                                        "kanji", RegexOptions.IgnoreCase) = True Then
                        strToolExePathKanji = strToolExePath
                    Else
                        strToolExePathScript = strToolExePath
                    End If
                End If
                key2.Close()
            Next

            ' A kanji-capable install is preferred. The executable is expected beside the DLL, and
            ' the path is cleared if that file does not exist. Example: a DLL at D:\tool\bin\x.dll
            ' gives D:\tool\bin\gswin32c.exe.
            If strToolExePathKanji <> "" Then
                strToolExePath = strToolExePathKanji
            Else
                strToolExePath = strToolExePathScript
            End If

            If strToolExePath <> "" Then
                strToolGSExePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(strToolExePath),
                                                          GS_EXE_FILE_NAME)
                If System.IO.File.Exists(strToolGSExePath) = False Then
                    strToolGSExePath = ""
                End If
            End If
            key.Close()
        End If

        '----------------------------------------------------------------
        '【結果】
        ' ツールのフルパスは、m_strGSExePath に返されます。
        m_strGSExePath = strToolGSExePath

        ' The flag is set even when nothing was found, so the lookup is not repeated. The empty
        ' path then makes GetImageInPdfPage do nothing.
        m_blnConfirmedAvailablePDFPageToImg = True
    End Sub

    ''' <summary>
    ''' テキストファイルから内容を入れる
    ''' </summary>
    ''' <param name="strFile">ファイル名</param>
    ''' <remarks></remarks>
    Private Sub GetDataFromTextFile(ByVal strFile As String)

        Try
            Dim strText As String

            ' The file is always decoded as UTF-8.
            Using objReader = New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("UTF-8"))
                strText = objReader.ReadToEnd()
            End Using
            ' Bare < and > in plain text become full-width so GetDataFromText does not treat them
            ' as tags. Only sub, sup, img and u tags stay as tags.
            strText = ConvNarrowGtLtCharToWide(strText)

            GetDataFromText(strText)

        Catch ex As Exception
            ' Any failure, including one raised while parsing in GetDataFromText, is reported as
            ' FileNotAvailableException naming the file. The original message is not passed on.
            Throw New FileNotAvailableException(GetStringFormat("文件格式不正确。" + ControlChars.NewLine + "（{0}）", {strFile}))
        End Try

    End Sub

    ''' <summary>
    ''' Word文書から情報を取得
    ''' </summary>
    ''' <param name="strFile">文書ファイル</param>
    ''' <remarks></remarks>
    Private Sub GetDataFromDocFile(strFile As String)
        Dim strPath As String
        ' The thread object is created on every call but started only when a wait window is shown.
        ' Otherwise ConvDocToHTML runs on this thread.
        Dim thConv As New Threading.Thread(AddressOf ConvDocToHTML)

        Try
            ' This temp folder is both the HTML output folder and m_strWorkPath, where
            ' ConvDocToHTML unpacks OLE images into an images subfolder. GetDataFromHtml writes
            ' cvt2.htm into the folder of this same TempFolder object. The folder is deleted only
            ' when this Using block ends, after GetDataFromHtml has finished.
            Using tmp As New clsUtil_CW.TempFolder
                strPath = tmp.GetTempFolder()
                ' m_exConvert is reset so only an error from this conversion is rethrown below.
                m_exConvert = Nothing

                m_strDocFile = strFile
                m_strHtmlFile = System.IO.Path.Combine(strPath, "cvt1.htm")
                m_strWorkPath = strPath

                '（別スレッドで実行）
                If m_blnShowWaitMsg Then
                    ' With a wait window, the conversion runs on a background thread. The Update
                    ' calls repaint the wait and owner windows before Join blocks this thread
                    ' until the conversion ends.
                    m_frmWait = New frmWait_CW(m_frmOwner)
                    m_frmWait.ShowMsg("转换文档文件．．．", False)

                    thConv.IsBackground = True
                    thConv.Start()

                    m_frmWait.Update()
                    If IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()
                    thConv.Join()
                    m_frmWait.Update()
                    If IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()
                Else
                    ConvDocToHTML()
                End If

                ' ConvDocToHTML stores its exception instead of throwing. It is turned into
                ' FileNotAvailableException here, so a failed conversion never reaches
                ' GetDataFromHtml.
                If m_exConvert IsNot Nothing Then
                    Throw New FileNotAvailableException(m_exConvert.Message.ToString())
                End If

                ' Passing tmp makes GetDataFromHtml reuse this folder instead of making and
                ' deleting its own.
                GetDataFromHtml(m_strHtmlFile, tmp)
            End Using
        Finally
            ' GetDataFromHtml also closes the wait window in its Finally. This close covers
            ' failures that happen before GetDataFromHtml runs.
            If IsFormClosed(m_frmWait) = False Then
                m_frmWait.Close()
            End If
            m_frmWait = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' HTMLファイルから内容を取得
    ''' </summary>
    ''' <param name="strFile">ファイル名</param>
    ''' <remarks></remarks>
    Private Sub GetDataFromHtml(strFile As String, Optional objTempPath As clsUtil_CW.TempFolder = Nothing)
        Dim blnHaveTempFolder As Boolean = False
        Dim dblValue As Decimal
        Dim doc As HtmlDocument
        Dim mc As Match
        Dim mcs As MatchCollection
        Dim strText As String
        Dim strTemp As String
        Dim strFilePathTemp As String
        Dim strTagText As String
        Dim strChk As String
        Dim strTargetFile As String
        Dim strHtml As String
        Dim strNo As String
        Dim strSupEnd As String = ""
        Dim strSup As String = ""
        Dim strData As String = ""
        Dim strTempFullPath As String
        Dim strClass As String
        Dim enc As System.Text.Encoding

        Try
            ' The timeout flag is cleared before each load so an earlier timeout does not end this
            ' load at once.
            m_blnTimeOut = False

            ' A wait window is created here only when GetDataFromDocFile has not already created
            ' one.
            If m_blnShowWaitMsg AndAlso m_frmWait Is Nothing Then
                m_frmWait = New frmWait_CW(m_frmOwner)
                m_frmWait.ShowMsg("转换文档文件．．．", False)
                m_frmWait.Update()
                If IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()
            End If

            ' blnHaveTempFolder marks a folder created here, which the Finally disposes. A folder
            ' passed in stays the caller's to dispose.
            If objTempPath Is Nothing Then
                blnHaveTempFolder = True
                objTempPath = New clsUtil_CW.TempFolder
                strTempFullPath = objTempPath.GetTempFolder()
            Else
                strTempFullPath = objTempPath.CurrentPath
            End If

            strFilePathTemp = System.IO.Path.Combine(strTempFullPath, "cvt2.htm")

            '文書の前処理
            tim.Interval = 1000 * HTML_LOAD_TIMEOUT_SEC
            ' Each navigation gets its own 60 000 ms window (HTML_LOAD_TIMEOUT_SEC × 1000). The
            ' loop pumps messages with DoEvents so the browser can load and the timer can tick on
            ' this thread.
            tim.Start()

            ' The blank page is loaded and waited for before the file, so the Complete state
            ' checked next belongs to the file's own load.
            wb.Navigate("about:blank")

            Do Until wb.ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut = True Then
                    WriteLog("clsDocText.GetDataFromHtml",
                            ERR_LEVEL.ERR,
                            "使用超时。" & vbTab & "about:blank" & vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            Loop
            tim.Stop()

            tim.Interval = 1000 * HTML_LOAD_TIMEOUT_SEC
            tim.Start()

            wb.Navigate(strFile)

            Do Until wb.ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut = True Then
                    WriteLog("clsDocText.GetDataFromHtml",
                            ERR_LEVEL.ERR,
                            "使用超时。" & vbTab & strFile & vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            Loop
            tim.Stop()

            doc = wb.Document

            ' The raw file is read again with the encoding the browser reported. The regex steps
            ' below work on the source markup, not on the browser's DOM.
            Using sr As New IO.StreamReader(strFile,
                                            System.Text.Encoding.GetEncoding(doc.Encoding))
                strText = sr.ReadToEnd()
            End Using

            ' A file with no body tag gives an empty parse. GetDataFromText("") still runs, so all
            ' results stay empty and the warning step is still reached.
            If Regex.IsMatch("" & strText,
                             "<body[^>]*>",
                             RegexOptions.IgnoreCase) = False Then
                GetDataFromText("")
                Exit Sub
            End If

            ' Only the body content is kept. Everything before the body tag, and everything from
            ' the closing body tag on, is dropped.
            strText = Regex.Replace("" & strText,
                                    "^[\s\S]*?<body[^>]*>",
                                    "",
                                    RegexOptions.IgnoreCase)
            strText = Regex.Replace("" & strText,
                                    "</body[^>]*>[\s\S]*$",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' Conditional markers of the form <![…]> are dropped; the content between them stays.
            strText = Regex.Replace("" & strText,
                                    "<!\[[^\]]+\]>", "")

            ' 文本框内里的内容已经比较麻烦，所以转换成Div直接简单忽略。
            strText = Regex.Replace("" & strText,
                                    "<v:textbox(\s+[^>]*)?>",
                                    "<div value=""v:textbox"">")

            ' Text boxes become div elements tagged value="v:textbox" so the DOM pass below can
            ' find and empty them.
            strText = Replace(strText,
                              "</v:textbox>",
                              "</div>")

            ' 先前变换OLE和图片
            ' 図をImgタグに変換
            strTemp = strText

            ' A VML image block is a comment start, the v:imagedata element and an HTML img
            ' fallback. When the imagedata attributes name a png, jpg, jpeg, bmp or gif file, the
            ' whole block becomes '<img ' plus those attributes. Otherwise the block is replaced
            ' by the fallback img tag alone.
            mcs = Regex.Matches("" & strTemp,
                                  "<!--[^>]*>\s*(<[^>]*>\s*)*?<v:imagedata(?<OFFICE_ELM>[^>]+>)\s*(<[^>]*>\s*)+(?<HTML_ELM><img[^>]*>)",
                                  RegexOptions.IgnoreCase)

            For Each mc In mcs
                strChk = "" & mc.Value
                strTargetFile = "" & mc.Groups("OFFICE_ELM").Value
                strTagText = "" & mc.Groups("HTML_ELM").Value

                ' Wordファイルにて Office固有の参照から、png等が使用されている場合は、Image要素を差し替え
                If Regex.IsMatch("" & strTargetFile,
                                 "\.(png|jpg|jpeg|bmp|gif)[""\s>]",
                                 RegexOptions.IgnoreCase) Then
                    strText = Replace(strText,
                                      strChk,
                                      "<img " + strTargetFile)
                Else
                    strText = Replace(strText, strChk, strTagText)
                End If
            Next

            ' The cleaned markup is loaded back into the browser's body so elements can be found
            ' by tag and class name.
            doc.Body.InnerHtml = strText

            With doc.Body
                For Each objDiv As HtmlElement In .GetElementsByTagName("div")
                    ' Word comment text (div msocomtxt) and comment references (span
                    ' MsoCommentReference) are emptied and flagged. Comment anchors (a
                    ' msocomanchor) are emptied without setting the flag. Text boxes are emptied
                    ' and flagged separately.
                    strClass = objDiv.GetAttribute("classname")
                    If strClass = "msocomtxt" Then
                        ' コメントにした場合 - コメントを除去
                        m_blnExistWordComment = True
                        objDiv.InnerHtml = ""
                    End If
                Next

                For Each objSpan As HtmlElement In .GetElementsByTagName("span")
                    strClass = objSpan.GetAttribute("classname")
                    If strClass = "MsoCommentReference" Then
                        ' コメントにした場合 - コメントを除去
                        m_blnExistWordComment = True
                        objSpan.InnerHtml = ""
                    End If
                Next

                For Each objA As HtmlElement In .GetElementsByTagName("a")
                    strClass = objA.GetAttribute("classname")
                    If strClass = "msocomanchor" Then
                        ' コメントにした場合 - 削除
                        objA.InnerHtml = ""
                    End If
                Next

                For Each objDiv As HtmlElement In .GetElementsByTagName("div")
                    strClass = "" & objDiv.GetAttribute("value")
                    If strClass = "v:textbox" Then
                        ' テキストボックスにした場合 - テキストを除去
                        m_blnExistWordTextBox = True
                        objDiv.InnerHtml = ""
                    End If
                Next
            End With

            For Each elmImg As HtmlElement In doc.GetElementsByTagName("IMG")
                ' Each src is parsed as a Uri and replaced with its LocalPath, so file URIs become
                ' plain paths for the later file checks.
                elmImg.SetAttribute("src", New Uri(elmImg.GetAttribute("src")).LocalPath)
            Next

            ' The body is written out as a standalone UTF-8 page and read back, so the following
            ' steps work on the browser's serialized markup.
            strFile = System.IO.Path.Combine(strTempFullPath, "work.htm")

            strText = "<html><head>" +
                        "<meta http-equiv=""Content-Type"" content=""text/html; charset=UTF-8"">" +
                        "</head>" + doc.Body.OuterHtml + "</html>"

            enc = System.Text.Encoding.UTF8
            Using sw As New IO.StreamWriter(strFile, False, enc)
                sw.Write(strText)
            End Using

            Using sr As New IO.StreamReader(strFile, enc)
                strHtml = sr.ReadToEnd()
            End Using

            ' alt属性を取り除く（IE9でaltの入った【図１】などが図に見えてしまう）
            strHtml = Regex.Replace("" & strHtml,
                                    "alt=""[^""]*""",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' Comments, declarations, anchor tags and the title element are removed.
            strText = Regex.Replace("" & strHtml, "<!\-\-[\s\S]*?\-\->", "")
            strText = Regex.Replace("" & strText, "<![\s\S]*?>", "")
            strText = Regex.Replace("" & strText,
                                    "</?A[^>]*>",
                                    "",
                                    RegexOptions.IgnoreCase)
            strText = Regex.Replace("" & strText,
                                    "<title>[\s\S]*?</title>",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' 取消线的文字直接删除。
            strText = Regex.Replace("" & strText,
                                    "<s(\s+[^>]*)?>[\s\S]*?</s>",
                                    "",
                                    RegexOptions.IgnoreCase)

            strText = Regex.Replace("" & strText,
                                    "<strike(\s+[^>]*)?>[\s\S]*?</strike>",
                                    "",
                                    RegexOptions.IgnoreCase)

            strText = Regex.Replace("" & strText,
                                    "<del(\s+[^>]*)?>[\s\S]*?</del>",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' HTMLタグが、【】内にあるとタグ内に改行されてしまうため、HTMLタグを取り除く
            mcs = Regex.Matches("" & strText, "【[^】]*<[^>]*>[^】]*】")
            ' Example: 【图<b>1</b>】 becomes 【图1】.
            For Each mc In mcs
                strChk = "" & mc.Value
                strText = Replace(strText, strChk, Regex.Replace("" & strChk, "<[^>]*>", "", RegexOptions.IgnoreCase))
            Next

            ' 查找上标/下标，转换成上标下标标签
            strTemp = strText

            ' Word raises or lowers text with mso-text-raise on a span. A positive value becomes
            ' sup, a negative one sub, and zero keeps only the inner text. Example:
            ' mso-text-raise:-3.0pt parses as -3.0 and wraps the text in sub. Values that do not
            ' parse leave the span as it is.
            mcs = Regex.Matches("" & strTemp,
                              "<SPAN[^>]*?mso\-text\-raise\s*\:\s*([\-\d\.]+)[^>]*>([\s\S]+?)</SPAN>",
                              RegexOptions.IgnoreCase)

            For Each mc In mcs
                strNo = mc.Groups(1).Value
                If Decimal.TryParse(strNo, dblValue) Then
                    strSup = ""
                    strSupEnd = ""
                    If dblValue > 0 Then
                        strSup = "<sup>"
                        strSupEnd = "</sup>"
                    ElseIf dblValue < 0 Then
                        strSup = "<sub>"
                        strSupEnd = "</sub>"
                    End If

                    strText = Replace(strText,
                                      "" & mc.Value,
                                      strSup & "" & mc.Groups(2).Value & strSupEnd)

                End If
            Next

            ' Formatting tags that must survive become {tag} text, with attributes dropped, so
            ' they pass through InnerText below. Example: '<sup class=x>' becomes '{sup}' and
            ' '</u>' becomes '{/u}'.
            strText = Regex.Replace("" & strText,
                                    "<((/?(su[bp]|hr|u|center))(\s+[^>]*)?)>",
                                    "{$2}",
                                    RegexOptions.IgnoreCase)

            ' The OLE markers written by ConvDocToHTML may have tags or whitespace around the
            ' number. The pattern accepts those, and group 2 holds the number, so marker 3 becomes
            ' an img tag pointing at ./images/ole3.png.
            If m_blnExistOLE Then
                strText = Regex.Replace("" & strText,
                                        GetStringFormat(OLE_MARK_FMT, {"(\s*<[^>]+>)*\s*([0-9]+)(\s*<[^>]+>)*\s*"}),
                                        OLE_IMG_SRC_PTN)
            End If

            ' The result is saved as cvt2.htm and loaded, so the browser resolves the images and
            ' supplies the text.
            Using sw As New IO.StreamWriter(strFilePathTemp, False, enc)
                sw.Write(strText)
            End Using

            wb.Navigate(strFilePathTemp)
            Do Until wb.ReadyState = WebBrowserReadyState.Complete
                System.Windows.Forms.Application.DoEvents()
            Loop

            doc = wb.Document
            If m_blnReqImages Then
                ' GetImageList copies the images and adds IMG template text after each image
                ' before InnerText is read, so the template appears in the extracted text.
                GetImageList(doc)
            End If

            ' InnerText of the html element drops every real tag. Only the {tag} placeholders and
            ' the image markers remain to be turned back.
            If doc.GetElementsByTagName("HTML").Count > 0 Then
                strData = doc.GetElementsByTagName("HTML")(0).InnerText
            End If

            ' The placeholders from above return to tags, for example '{/sub}' becomes '</sub>'.
            strData = Regex.Replace("" & strData,
                                    "\{(/?(su[bp]|hr|u|center))\}",
                                    "<$1>",
                                    RegexOptions.IgnoreCase)

            ' １５歳等の上下付け選択が遠い場合に、文字「歳」があらわれてしまうので、
            ' もし上下付け中身が、スペースだけの場合、取り除く
            strData = Replace(strData,
                              "<sub>",
                              "<sub>",
                              1, -1,
                              CompareMethod.Text)

            strData = Replace(strData,
                              "</sub>",
                              "</sub>",
                              1, -1,
                              CompareMethod.Text)

            strData = Replace(strData,
                              "<sup>",
                              "<sup>",
                              1, -1,
                              CompareMethod.Text)

            strData = Replace(strData,
                              "</sup>",
                              "</sup>",
                              1, -1,
                              CompareMethod.Text)

            ' Sub or sup pairs that hold only whitespace, including the full-width space, are
            ' removed.
            strData = Regex.Replace("" & strData,
                                   "<sub>(\s|　)*</sub>",
                                   "",
                                   RegexOptions.IgnoreCase)

            strData = Regex.Replace("" & strData,
                                   "<sup>(\s|　)*</sup>",
                                   "",
                                   RegexOptions.IgnoreCase)

            ' Image markers become angle brackets last, after all tag stripping, giving tags such
            ' as <IMG src="img_0001.png" border="0">.
            strData = Replace(strData,
                              DOC_IMAGE_START,
                              "<")

            strData = Replace(strData,
                              DOC_IMAGE_END,
                              ">")

            ' All readers end here; GetDataFromText does the section split on the extracted text.
            GetDataFromText(strData)

        Catch ex As IO.IOException
            ' Only IO errors are converted here. The timeout's FileNotAvailableException and other
            ' exceptions pass through unchanged.
            Throw New FileNotAvailableException(ex.Message)

        Finally
            ' Cleanup runs on every exit, including the early Exit Sub for a file without a body.
            If blnHaveTempFolder AndAlso _
              objTempPath IsNot Nothing Then
                objTempPath.Dispose()
            End If

            If IsFormClosed(m_frmWait) = False Then
                m_frmWait.Close()
            End If
            m_frmWait = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' XMLファイルから内容を取得
    ''' </summary>
    ''' <param name="strFile">ファイル名</param>
    ''' <remarks></remarks>
    Private Sub GetDataFromXml(strFile As String)
        Dim doc As HtmlDocument
        Dim mc As Match
        Dim mcs As MatchCollection
        Dim strData As String
        Dim strChk As String
        Dim strText As String = ""
        Dim mc2 As Match
        Dim strDivSt As String
        Dim strItem As String

        Try
            ' The XML is loaded in the browser the same way as in GetDataFromHtml, with the same
            ' timeout for each navigation. The rendered page is used, not the raw file.
            m_blnTimeOut = False

            If m_blnShowWaitMsg AndAlso m_frmWait Is Nothing Then
                m_frmWait = New frmWait_CW(m_frmOwner)
                m_frmWait.ShowMsg("转换文档文件．．．", False)
                m_frmWait.Update()
                If IsFormClosed(m_frmOwner) = False Then m_frmOwner.Update()
            End If

            '文書の前処理
            tim.Interval = 1000 * HTML_LOAD_TIMEOUT_SEC
            tim.Start()

            wb.Navigate("about:blank")

            Do Until wb.ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut = True Then
                    WriteLog("clsDocText.GetDataFromXml",
                            ERR_LEVEL.ERR,
                            "使用超时。" & vbTab & "about:blank" & vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            Loop
            tim.Stop()

            tim.Interval = 1000 * HTML_LOAD_TIMEOUT_SEC
            tim.Start()

            wb.Navigate(strFile)

            Do Until wb.ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut = True Then
                    WriteLog("clsDocText.GetDataFromXml",
                             ERR_LEVEL.ERR,
                             "使用超时。" & vbTab & strFile & vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            Loop
            tim.Stop()

            doc = wb.Document

            strData = ""

            ' Images are processed in the DOM before OuterHtml is read, so TIFF links are already
            ' replaced by image template text.
            If doc.GetElementsByTagName("HTML").Count > 0 Then
                GetImageListOnXML(doc)
                strData = doc.GetElementsByTagName("HTML")(0).OuterHtml
            End If

            ' Without a body, the parse runs on empty text, as in GetDataFromHtml.
            If Regex.IsMatch("" & strData,
                             "<body[^>]*>",
                             RegexOptions.IgnoreCase) = False Then
                GetDataFromText("")
                Exit Sub
            End If

            strData = Regex.Replace("" & strData,
                                    "^[\s\S]*?<body(\s+[^>]*)?>",
                                    "",
                                    RegexOptions.IgnoreCase)
            strData = Regex.Replace("" & strData,
                                    "</body(\s+[^>]*)?>[\s\S]*$",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' </div>の後ろは改行にする
            strData = Regex.Replace("" & strData,
                                    "(</div(\s+[^>]*)?>)\s*",
                                    "$1" & vbLf,
                                    RegexOptions.IgnoreCase)

            ' 【图…】の直後に画像がある場合は、その前に【附图】を挿入
            strDivSt = "<div(\s+[^>]*)?>\s*【图[^】]+】\s*(</?div(\s+[^>]*)?>\s*)*" + Regex.Escape(DOC_IMAGE_START)
            ' Only the first div whose 【图…】 label is followed, through div tags, by the image
            ' marker is matched. Replace then prefixes every identical copy of that matched string
            ' with 【附图】, which the figures-section patterns can match.
            mc2 = Regex.Match("" & strData, strDivSt, RegexOptions.IgnoreCase)
            If mc2.Success Then
                strItem = mc2.Value
                strData = Replace(strData, strItem, "【附图】" + strItem)
            End If

            ' alt属性を取り除く（IE9でaltの入った【図１】などが図に見えてしまう）
            strData = Regex.Replace("" & strData,
                                    "alt=""[^""]*""",
                                    "",
                                    RegexOptions.IgnoreCase)

            strData = Regex.Replace("" & strData,
                                    "<!\-\-[\s\S]*?\-\->",
                                    "")

            strData = Regex.Replace("" & strData,
                                    "alt=""[^""]*""",
                                    "",
                                    RegexOptions.IgnoreCase)

            strData = Regex.Replace("" & strData,
                                    "<!\-\-[\s\S]*?\-\->",
                                    "")

            strData = Regex.Replace("" & strData,
                                    "<![\s\S]*?>",
                                    "")

            strData = Regex.Replace("" & strData,
                                    "</?A[^>]*>",
                                    "",
                                    RegexOptions.IgnoreCase)

            strData = Regex.Replace("" & strData,
                                    "<title>[\s\S]*?</title>",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' 取消线的文字直接删除。
            strData = Regex.Replace("" & strData,
                                    "<s(\s+[^>]*)?>[\s\S]*?</s>",
                                    "",
                                    RegexOptions.IgnoreCase)

            strData = Regex.Replace("" & strData,
                                    "<strike(\s+[^>]*)?>[\s\S]*?</strike>",
                                    "",
                                    RegexOptions.IgnoreCase)

            strData = Regex.Replace("" & strData,
                                    "<del(\s+[^>]*)?>[\s\S]*?</del>",
                                    "",
                                    RegexOptions.IgnoreCase)

            ' HTMLタグが、【】内にあるとタグ内に改行されてしまうため、HTMLタグを取り除く
            mcs = Regex.Matches("" & strData, "【[^】]*<[^>]*>[^】]*】")
            For Each mc In mcs
                strChk = "" & mc.Value
                strData = Replace(strData, strChk, Regex.Replace("" & strChk, "<[^>]*>", "", RegexOptions.IgnoreCase))
            Next

            ' 上下付き等のタグを一時的に{}に置き換える
            strData = Regex.Replace("" & strData,
                                    "<((/?(su[bp]|hr|u|center))(\s+[^>]*)?)>",
                                    "{$2}",
                                    RegexOptions.IgnoreCase)

            strText = strData
            ' htmlタグの除去
            strText = Regex.Replace("" & strText,
                                    "<br(\s*[^>]*)?/?>",
                                    vbCrLf,
                                    RegexOptions.IgnoreCase)
            ' br tags have become CRLF, and every remaining tag is now deleted. Only the {tag}
            ' placeholders and the image markers survive.
            strText = Regex.Replace("" & strText,
                                    "<[^>]+>",
                                    "")

            strText = Regex.Replace("" & strText,
                                    "\{(/?(su[bp]|hr|u|center))\}",
                                    "<$1>",
                                    RegexOptions.IgnoreCase)

            ' １５歳等の上下付け選択が遠い場合に、文字「歳」があらわれてしまうので、
            ' もし上下付け中身が、スペースだけの場合、取り除く

            strText = Replace(strText,
                              "<sub>",
                              "<sub>",
                              1, -1,
                              CompareMethod.Text)

            strText = Replace(strText,
                              "</sub>",
                              "</sub>",
                              1, -1,
                              CompareMethod.Text)

            strText = Replace(strText,
                              "<sup>",
                              "<sup>",
                              1, -1,
                              CompareMethod.Text)

            strText = Replace(strText,
                              "</sup>",
                              "</sup>",
                              1, -1,
                              CompareMethod.Text)

            strText = Regex.Replace("" & strText,
                                   "<sub>(\s|　)*</sub>",
                                   "",
                                   RegexOptions.IgnoreCase)

            strText = Regex.Replace("" & strText,
                                   "<sup>(\s|　)*</sup>",
                                   "",
                                   RegexOptions.IgnoreCase)

            strText = Replace(strText,
                              DOC_IMAGE_START,
                              "<")

            strText = Replace(strText,
                              DOC_IMAGE_END,
                              ">")

            ' Runs of CR and LF become a single LF, so blank lines collapse too: "a\r\n\r\nb"
            ' becomes "a\nb".
            strText = Regex.Replace("" & strText,
                                    "[\r\n]+",
                                    vbLf)

            GetDataFromText(strText)

        Finally
            ' There is no Catch here, so load timeouts and other errors reach the caller as
            ' thrown.
            If IsFormClosed(m_frmWait) = False Then
                m_frmWait.Close()
            End If
            m_frmWait = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' 文書のテキストプロパティー
    ''' </summary>
    ''' <param name="blnRemoveUnderLine">下線を消すか否か</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDocText(ByVal strText As String,
                                Optional blnRemoveUnderLine As Boolean = True) As String
        '--- 下線を消す
        If blnRemoveUnderLine = True Then
            ' Removes opening u tags, with or without attributes, and closing u tags. Example: '<u
            ' class=a>x</u>' gives 'x'. Other tags are kept.
            strText = Regex.Replace("" & strText, "</?u(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
        End If

        Return strText
    End Function

    ''' <summary>
    ''' PDF内の画像の情報を取得
    ''' </summary>
    ''' <param name="intID">画像ID</param>
    ''' <param name="strHtml">Html内容</param>
    ''' <param name="strImgTag">対象画像タグ（戻ります）</param>
    ''' <returns>画像領域</returns>
    ''' <remarks></remarks>
    Private Function GetPdfImageRect(ByVal intID As Integer,
                                     ByVal strHtml As String,
                                     ByRef strImgTag As String) As RectangleF

        Dim mc As Match
        Dim mc1 As Match
        Dim strTemp As String
        Dim strValue As String
        Dim arr() As String
        Dim sngX As Single
        Dim sngY As Single
        Dim sngW As Single
        Dim sngH As Single
        Dim r As RectangleF

        'ValueからX,Y,Width,Heigth取得
        'value="329.4,102.3,767.1,619"
        strImgTag = ""

        ' Finds the first img tag whose attributes contain id="N" and reads its value attribute as
        ' X,Y,Width,Height. Example: value="329.4,102.3,767.1,619" gives RectangleF(329.4, 102.3,
        ' 767.1, 619). strImgTag returns the whole tag whenever the tag is found, even when the
        ' value cannot be parsed.
        mc = Regex.Match("" & strHtml,
                         "<img\s+([^>]*?id=""" & intID.ToString() & """[^>]*)>",
                         RegexOptions.IgnoreCase)
        If mc.Success Then
            strImgTag = mc.Value
            strTemp = mc.Groups(1).Value
            mc1 = Regex.Match("" & strTemp,
                              "value=""([^""]+)""",
                              RegexOptions.IgnoreCase)

            If mc1.Success Then
                strValue = mc1.Groups(1).Value
                arr = Split(strValue, ",")
                If arr.Length = 4 Then
                    If Single.TryParse(arr(0), sngX) _
                      AndAlso Single.TryParse(arr(1), sngY) _
                      AndAlso Single.TryParse(arr(2), sngW) _
                      AndAlso Single.TryParse(arr(3), sngH) Then
                        ' A tag without a valid four-number value gives an empty rectangle, as
                        ' does a missing tag.
                        Dim recTemp As RectangleF =
                            New RectangleF(sngX, sngY, sngW, sngH)
                        r = recTemp
                    End If
                End If
            End If

            Return r
        End If

        ' With no matching tag, strImgTag stays empty.
        Return Nothing
    End Function

    ''' <summary>
    ''' PDF内の画像の情報を取得
    ''' </summary>
    ''' <param name="strHtml">Html内容</param>
    ''' <returns>画像領域の情報一覧</returns>
    ''' <remarks></remarks>
    Private Function GetPdfImageRectDic(ByVal strHtml As String) As Dictionary(Of Integer, PDF_IMAGE_INFO)

        Dim mcs As MatchCollection
        Dim mc As Match
        Dim mc1 As Match
        Dim strImgTag As String
        Dim strTemp As String
        Dim strValue As String
        Dim arr() As String
        Dim sngX As Single
        Dim sngY As Single
        Dim sngW As Single
        Dim sngH As Single
        Dim strKey As String
        Dim intID As Integer
        Dim dic As Dictionary(Of Integer, PDF_IMAGE_INFO) = New Dictionary(Of Integer, PDF_IMAGE_INFO)

        ' Collects every img tag with an id and a four-number value into a dictionary keyed by id.
        ' Ids that are not integers are skipped, and when an id repeats only the first tag is
        ' kept.
        mcs = Regex.Matches("" & strHtml,
                         "<img\s+([^>]*?id=""([^""]+)""[^>]*)>",
                         RegexOptions.IgnoreCase)
        For Each mc In mcs
            strImgTag = mc.Value
            strTemp = "" & mc.Groups(1).Value
            mc1 = Regex.Match("" & strTemp,
                              "value=""([^""]+)""",
                              RegexOptions.IgnoreCase)

            If mc1.Success Then
                strValue = mc1.Groups(1).Value
                arr = Split(strValue, ",")
                If arr.Length = 4 Then
                    strKey = mc.Groups(2).Value
                    If Single.TryParse(arr(0), sngX) _
                      AndAlso Single.TryParse(arr(1), sngY) _
                      AndAlso Single.TryParse(arr(2), sngW) _
                      AndAlso Single.TryParse(arr(3), sngH) _
                      AndAlso Integer.TryParse(strKey, intID) _
                      AndAlso dic.ContainsKey(intID) = False Then
                        Dim recTemp As RectangleF =
                            New RectangleF(sngX, sngY, sngW, sngH)

                        dic.Add(intID, New PDF_IMAGE_INFO(strImgTag, recTemp))
                    End If
                End If
            End If
        Next

        Return dic
    End Function

    ''' <summary>
    ''' 画像リストを取得
    ''' </summary>
    ''' <param name="doc">文書</param>
    ''' <remarks></remarks>
    Private Sub GetImageList(ByVal doc As HtmlDocument)
        Dim intId As Integer = 0
        Dim img As HtmlElement
        Dim img1 As PSDocImage
        Dim strFile As String
        Dim strTypeChar As String
        Dim typType As PSDocImage.IMAGE_TYPE
        Dim imgIt As IMAGE_INFO
        Dim lstImg As List(Of IMAGE_INFO)
        Dim strNo As String
        Dim ptnNo As String
        Dim mc As Match
        Dim mcs As MatchCollection
        Dim strID As String
        Dim strImageTemplate As String = "<IMG src=""##SOURCE##"" border=""0"">"

        ' The IMG template holds the marker strings in place of < and >. When inserted into the
        ' DOM it is plain text, so it survives tag stripping and InnerText, and the markers are
        ' turned back into brackets later.
        strImageTemplate = Replace(strImageTemplate, "<", DOC_IMAGE_START)
        strImageTemplate = Replace(strImageTemplate, ">", DOC_IMAGE_END)

        Dim imgs As HtmlElementCollection = doc.GetElementsByTagName("IMG")

        For Each img In imgs

            '--- 絶対パスに変更
            Dim newSource As String = New Uri(img.GetAttribute("src")).LocalPath
            ' A missing source is looked for relative to the original Word file. The directories
            ' of the converted HTML and of the original are walked up together until the source
            ' path starts with the HTML-side directory, which is then swapped for the
            ' original-side one. Example: original C:\a\b\x.docx, HTML C:\t\q\cvt1.htm, source
            ' C:\t\pic.png. C:\t\q does not match, one level up C:\t does, and the result is
            ' C:\a\pic.png.
            If m_blnReqImages AndAlso Not (System.IO.File.Exists(newSource)) Then
                '--- 相対パスから絶対パスを作成

                If m_strDocFile <> "" AndAlso m_strHtmlFile <> "" Then
                    Try
                        Dim strDocPathPart As String = System.IO.Path.GetDirectoryName(m_strDocFile)
                        Dim strImageFilePath As String = System.IO.Path.GetDirectoryName(m_strHtmlFile)
                        Do
                            Dim strImagePathPattern As String = "^" + Regex.Escape(strImageFilePath)
                            If Regex.IsMatch("" & newSource, strImagePathPattern) Then
                                '--- 合致したので、相対パスから絶対パスを作成
                                newSource = Regex.Replace("" & newSource, strImagePathPattern, strDocPathPart)
                                Exit Do
                            Else
                                ' When either directory reaches its root, GetParent returns
                                ' Nothing. The FullName call then fails and lands in the Catch,
                                ' which leaves the source empty.
                                strDocPathPart = System.IO.Directory.GetParent(strDocPathPart).FullName
                                strImageFilePath = System.IO.Directory.GetParent(strImageFilePath).FullName
                            End If
                        Loop
                    Catch ex As Exception
                        newSource = ""
                    End Try
                Else
                    ' Sources that do not come from a converted Word file cannot be remapped and
                    ' are cleared.
                    newSource = ""
                End If
            End If

            '--- 画像ファイルのパスを保存
            img.SetAttribute("value", newSource)
        Next

        ' A text view of the body is built with img tags kept through the markers and all other
        ' tags and scripts dropped. The label after each image is searched for in this text.
        Dim strHtml As String = doc.Body.InnerHtml

        strHtml = Regex.Replace("" & strHtml,
                                "<(img[^>]*)>",
                                DOC_IMAGE_START + "$1" + DOC_IMAGE_END,
                                RegexOptions.IgnoreCase)

        strHtml = Regex.Replace("" & strHtml,
                                  "<SCRIPT[\s\S]*?</SCRIPT>",
                                  "",
                                  RegexOptions.IgnoreCase)

        strHtml = Regex.Replace("" & strHtml,
                                  "<[^>]*>",
                                  "",
                                  RegexOptions.IgnoreCase)
        strHtml = Replace(strHtml, DOC_IMAGE_START, "<")
        strHtml = Replace(strHtml, DOC_IMAGE_END, ">")

        lstImg = New List(Of IMAGE_INFO)
        imgs = doc.GetElementsByTagName("IMG")

        ' Images are numbered from 1 in document order, giving IDs img_0001, img_0002 and so on.
        For Each img In imgs
            intId = intId + 1
            strFile = img.GetAttribute("value")

            ' 画像の後ろの【图１】等から種別と番号を解析する
            ptnNo = "<IMG[^>]*" & Regex.Escape(strFile) & "[^>]+>(&nbsp;|\s)*(?<IMG_KEY>[图表化数]|公式)(?<IMG_NO>[\s\(（]*?[\d一二三四五六七八九十]+[\(（\-‐―－A-Za-zＡ-Ｚａ-ｚα-ω\)）]*)"

            ' The label is the character 图, 表, 化 or 数, or the word 公式, directly after the image
            ' with only spaces or &nbsp; between, followed by a number with optional brackets,
            ' dashes and letters. Example: an image followed by ' 图 3' gives Figure with number '
            ' 3', which PSDocImage later trims. With no label, the image stays Unknown with an
            ' empty number.
            typType = PSDocImage.IMAGE_TYPE.Unknown

            strNo = ""
            mcs = Regex.Matches("" & strHtml,
                                ptnNo,
                                RegexOptions.IgnoreCase)
            ' Every place the same file appears is tried, and the first label whose (type, number,
            ' file) triple is new is taken. If all are already taken, typType and strNo keep the
            ' values from the last match tried.
            For Each mc In mcs
                strTypeChar = mc.Groups("IMG_KEY").Value
                Select Case strTypeChar
                    Case "图"
                        typType = PSDocImage.IMAGE_TYPE.Figure
                    Case "表"
                        typType = PSDocImage.IMAGE_TYPE.Table
                    Case "化"
                        typType = PSDocImage.IMAGE_TYPE.Chem
                    Case "数"
                        typType = PSDocImage.IMAGE_TYPE.Math
                    Case "公式"
                        typType = PSDocImage.IMAGE_TYPE.Math2
                End Select

                Dim mcNo As Match = Regex.Match("" & mc.Groups("IMG_NO").Value,
                                            "[一二三四五六七八九十]+")
                ' Numbers written with Chinese numerals go through ConvOrdinalToNumber2; others go
                ' through ConvNarrowChar.
                If mcNo.Success Then
                    strNo = ConvOrdinalToNumber2(mc.Groups("IMG_NO").Value)
                Else
                    strNo = ConvNarrowChar(mc.Groups("IMG_NO").Value)
                End If

                imgIt = New IMAGE_INFO(typType, strNo, strFile)

                If lstImg.Contains(imgIt) = False Then
                    lstImg.Add(imgIt)
                    Exit For
                End If

            Next
            strID = "img_" & Format(intId, "0000")

            ' The PSDocImage constructor copies and normalizes the file. A missing file gives no
            ' temp file, and such an image is neither listed nor given template text.
            img1 = New PSDocImage(typType,
                                  strID,
                                  strFile,
                                  strNo)

            If img1.TempFile IsNot Nothing Then
                m_lstDocImg.Add(img1)
                ' The template text is appended after the image element, so the image's local name
                ' lands in the extracted text at the image's position.
                img.OuterHtml = img.OuterHtml +
                                Replace(strImageTemplate, "##SOURCE##", img1.LocalFileName)
            End If

        Next

    End Sub

    ''' <summary>
    ''' XmlからHTML格式 doc中图像例，并获取它的目录
    ''' </summary>
    ''' <param name="doc">文書</param>
    ''' <remarks></remarks>
    Private Sub GetImageListOnXML(ByVal doc As HtmlDocument)
        Dim intID As Integer = 0
        Dim dicImgs As Dictionary(Of String, List(Of clsUtil_CW.TempFile)) =
            New Dictionary(Of String, List(Of clsUtil_CW.TempFile))
        Dim dicImgID As Dictionary(Of String, String) =
            New Dictionary(Of String, String)

        ' Labels are looked up in the body's plain text, where 【第n图】 is first rewritten as 【图n】.
        Dim strText As String = doc.Body.InnerText
        strText = Regex.Replace("" & strText, "【第([^图】]+)图】", "【图$1】")

        Dim strImageTemplate As String = "<IMG src=""##SOURCE##"" border=""0"">"

        strImageTemplate = Replace(strImageTemplate, "<", DOC_IMAGE_START)
        strImageTemplate = Replace(strImageTemplate, ">", DOC_IMAGE_END)

        Dim aList As HtmlElementCollection = doc.GetElementsByTagName("A")
        ' Only links to .tif or .tiff files are handled; each one becomes image template text or
        ' is removed.
        For Each a As HtmlElement In aList
            Dim href As String = a.GetAttribute("href")
            If href = "" Then Continue For
            Dim uriHref As System.Uri = New System.Uri(href)

            Dim strImgPath As String = uriHref.LocalPath

            Select Case LCase(System.IO.Path.GetExtension(strImgPath))
                Case LCase(".tif"), LCase(".tiff")
                    Dim blnEmbed As Boolean = False

                    Dim strInnerText As String = a.InnerText

                    If m_blnReqImages Then
                        Try
                            If System.IO.File.Exists(strImgPath) Then
                                Dim img1 As PSDocImage = Nothing
                                Dim tmpImg As clsUtil_CW.TempFile = Nothing
                                Dim arrFiles As List(Of clsUtil_CW.TempFile)

                                ' Each TIFF is split into page temp files once and cached by path,
                                ' so several links to one file share the same list.
                                If dicImgs.ContainsKey(strImgPath) Then
                                    arrFiles = dicImgs.Item(strImgPath)
                                Else
                                    arrFiles = GetTempImageFileList(strImgPath)
                                    dicImgs.Add(strImgPath, arrFiles)
                                End If

                                Dim strImgID As String = ""
                                ' Links with the same text reuse the image built for the first of
                                ' them, so each link text gives one PSDocImage and one ID.
                                If dicImgID.ContainsKey(strInnerText) Then
                                    strImgID = dicImgID.Item(strInnerText)
                                    img1 = m_lstDocImg.Find(Function(x) x.FileID = strImgID)
                                Else
                                    ' The link text must end in a number N, which selects page N
                                    ' (index N-1) of the TIFF. The label is the 【图…】, 【表…】, 【化…】
                                    ' or 【数…】 right before the link text. Example: '【图2】 Page 3'
                                    ' gives a Figure numbered 2 from the third page. IDs here
                                    ' start at img_0000.
                                    Dim mc1 As Match = Regex.Match("" & strInnerText, "(\d+)\s*$")
                                    If mc1.Success Then
                                        Dim strImgNo As String = mc1.Groups(1).Value
                                        Dim intImgNo As Integer
                                        If Integer.TryParse(strImgNo, intImgNo) Then
                                            ' 【图１】図形などであればそれを解析
                                            Dim strKey As String = "【([图表化数])([^】]+)】\s*" + Regex.Escape(strInnerText)
                                            Dim strNo As String = ""

                                            Dim typType As PSDocImage.IMAGE_TYPE = PSDocImage.IMAGE_TYPE.Unknown
                                            Dim mcNo As Match = Regex.Match("" & strText, strKey, RegexOptions.IgnoreCase)
                                            If mcNo.Success Then
                                                Select Case mcNo.Groups(1).Value
                                                    Case "图"
                                                        typType = PSDocImage.IMAGE_TYPE.Figure
                                                    Case "表"
                                                        typType = PSDocImage.IMAGE_TYPE.Table
                                                    Case "化"
                                                        typType = PSDocImage.IMAGE_TYPE.Chem
                                                    Case "数"
                                                        typType = PSDocImage.IMAGE_TYPE.Math
                                                End Select

                                                strNo = mcNo.Groups(2).Value

                                                strImgID = "img_" & Format(intID, "0000")
                                                ' A page number past the end of the list throws. The
                                                ' Catch below logs it, and the link is then removed.
                                                tmpImg = arrFiles(intImgNo - 1)
                                                img1 = New PSDocImage(typType, strImgID & ".png", tmpImg, strNo)
                                                dicImgID.Add(strInnerText, strImgID)
                                                intID = intID + 1
                                            End If
                                        End If
                                    End If
                                End If

                                ' Without a label match, strImgID stays empty and img1 stays
                                ' Nothing, so the link is removed instead of embedded.
                                If strImgID <> "" AndAlso img1.TempFile IsNot Nothing Then
                                    If Not m_lstDocImg.Contains(img1) Then
                                        m_lstDocImg.Add(img1)
                                    End If
                                    a.OuterHtml = Replace(strImageTemplate, "##SOURCE##", img1.LocalFileName)
                                    blnEmbed = True
                                End If
                            End If
                        Catch ex As Exception
                            WriteLog("clsDocText.GetImageListOnXML",
                                     ERR_LEVEL.WAR,
                                     ex.ToString() + vbCrLf + strImgPath)
                        End Try

                        If blnEmbed = False Then
                            a.OuterHtml = ""
                        End If
                    Else
                        ' When images are not wanted, a link preceded by a figure label is
                        ' replaced by the template with ##SOURCE## left in, so an image tag still
                        ' marks the figure's place. Other links stay as they are.
                        Dim strPtn As String = "【图[\dＡ-Ｚａ-ｚA-Za-z\-\.\(\)]+】\s*" + Regex.Escape(strInnerText)
                        Dim mc1 As Match = Regex.Match("" & strText, strPtn, RegexOptions.IgnoreCase)
                        If mc1.Success Then
                            a.OuterHtml = strImageTemplate
                        End If
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' 保存表格等的图像的编号
    ''' </summary>
    ''' <param name="strDoc">文档区別</param>
    ''' <param name="strHtml">HTML本文</param>
    ''' <remarks></remarks>
    Private Sub SaveTableEtcImage(ByVal strDoc As String, ByVal strHtml As String)

        ' Figures and Unknown images are left out. Each remaining image is filed under strDoc only
        ' when an img tag with its local file name appears in this section's text. The image type
        ' picks the TABLE_ETC category: Table gives Biao, Chem gives Hua, Math gives Shu and Math2
        ' gives Other.
        Dim lst As List(Of PSDocImage) =
            m_lstDocImg.FindAll(Function(x) (x.ImageType = PSDocImage.IMAGE_TYPE.Table OrElse
                                             x.ImageType = PSDocImage.IMAGE_TYPE.Chem OrElse
                                             x.ImageType = PSDocImage.IMAGE_TYPE.Math OrElse
                                             x.ImageType = PSDocImage.IMAGE_TYPE.Math2))
        For Each img1 As PSDocImage In lst
            If Regex.IsMatch("" & strHtml,
                             "<img[^>]+" + Regex.Escape(img1.LocalFileName) + "[^>]*>",
                             RegexOptions.IgnoreCase) Then
                Select Case img1.ImageType
                    Case PSDocImage.IMAGE_TYPE.Table
                        SaveTableEtcTempImage(img1, strDoc, clsPatStory_Common_CW_BL.TABLE_ETC.Biao)
                    Case PSDocImage.IMAGE_TYPE.Chem
                        SaveTableEtcTempImage(img1, strDoc, clsPatStory_Common_CW_BL.TABLE_ETC.Hua)
                    Case PSDocImage.IMAGE_TYPE.Math
                        SaveTableEtcTempImage(img1, strDoc, clsPatStory_Common_CW_BL.TABLE_ETC.Shu)
                    Case PSDocImage.IMAGE_TYPE.Math2
                        SaveTableEtcTempImage(img1, strDoc, clsPatStory_Common_CW_BL.TABLE_ETC.Other)
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' 一時ファイルに図情報を保存する
    ''' </summary>
    ''' <param name="psi">画像情報</param>
    ''' <remarks></remarks>
    Private Sub SaveFigureTempImage(ByVal psi As PSDocImage)

        Dim chk As IMAGE_NO_CHECK_LEVEL
        Dim strChk As String
        Dim strNo As String = psi.ImageNo
        Dim strFigNoMark As String
        Dim img2 As clsUtil_CW.TempFile = psi.TempFile
        Dim strImageMark As String
        Dim imgInf As ImageInfo
        Dim szImg As Size

        strChk = ""
        strFigNoMark = strNo

        ' Images without a temp file are skipped without a warning.
        If img2 IsNot Nothing Then
            '--- 図番の確認
            strImageMark = "【图" + strNo + "】"

            ' CheckImageNo rates the number. The label is built from the same number, so 3 gives
            ' 【图3】 and an empty number gives 【图】.
            chk = CheckImageNo(strFigNoMark, strChk, "附图号")

            ' Any level except Err keeps the image, converted with quality 70 and the format flag
            ' given at load. A shrunk image also adds a warning that states its original width and
            ' height.
            If chk <> IMAGE_NO_CHECK_LEVEL.Err Then
                imgInf = New ImageInfo(clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure,
                                        img2, ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, m_blnConvImageFormat)

                m_lstImgFigure.Add(New DocDataImage(strNo, imgInf))

                If m_dtc IsNot Nothing AndAlso psi.IsShrunkImage Then
                    szImg = psi.OriginalImageSize

                    m_dtc.AddWarn("FIGURE", "FIGURE" & vbTab & strNo,
                                   strImageMark,
                                   DataCheckWarn.CHECK_TYPE.Format,
                                   DataCheckWarn.MEDIUM_TYPE.Both,
                                   DataCheckWarn.WARN_TYPE.Others,
                                   GetStringFormat("图像尺寸是超过规定的{0}×{1}像素的（{2}×{3}），缩小图像并读入。",
                                                   {CInt(2677).ToString(), CInt(4015).ToString(),
                                                    szImg.Width.ToString(), szImg.Height.ToString()}),
                                   Nothing, Nothing, False)
                End If
            End If

            ' A level other than Ok adds another warning with the text CheckImageNo returned in
            ' strChk. When the level is Err, that text is replaced by a message saying the image
            ' was not read.
            If m_dtc IsNot Nothing AndAlso chk <> IMAGE_NO_CHECK_LEVEL.Ok Then
                If chk = IMAGE_NO_CHECK_LEVEL.Err Then
                    strChk = GetStringFormat("因为它没有为数字{0}在这个软件识别，就被取消了这一形象的读数。",
                                            {strImageMark})
                End If

                m_dtc.AddWarn("FIGURE", "FIGURE" & vbTab & strNo,
                            strImageMark,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others,
                            strChk,
                            Nothing, Nothing, False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' 一時ファイルに表等の画像を保存する
    ''' </summary>
    ''' <param name="psi">画像情報</param>
    ''' <param name="strDoc">文書区分</param>
    ''' <param name="intID">項番</param>
    ''' <remarks></remarks>
    Private Sub SaveTableEtcTempImage(ByVal psi As PSDocImage,
                                      ByVal strDoc As String,
                                      ByVal intID As Integer)

        Dim chk As IMAGE_NO_CHECK_LEVEL
        Dim strChk As String
        Dim strNo As String = psi.ImageNo
        Dim strFigNoMark As String
        Dim strKey As String
        Dim img2 As clsUtil_CW.TempFile = psi.TempFile
        Dim strImageMark As String
        Dim imgInf As ImageInfo
        Dim szImg As Size

        strChk = ""
        strFigNoMark = strNo

        If img2 IsNot Nothing Then
            '--- 図番の確認
            strKey = GetTableEtcName(intID, False)

            ' The label takes the first character of the category name. For example, if
            ' GetTableEtcName gives a name starting with 表 and the number is 2, the label is 【表2】.
            strImageMark = "【" + Strings.Left(strKey, 1) + strNo + "】"

            chk = CheckImageNo(strFigNoMark, strChk, strKey + "编号")

            If chk <> IMAGE_NO_CHECK_LEVEL.Err Then

                ' The keep and warn rules are the same as in SaveFigureTempImage. The image type
                ' comes from the category, and the warning key includes strDoc, the category
                ' number and the image number.
                imgInf = New ImageInfo(ConvTableEtcToImageType(CType(intID, clsPatStory_Common_CW_BL.TABLE_ETC)),
                                        img2, ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, m_blnConvImageFormat)

                m_lstImgTableEtc.Add(New DocDataImage(strDoc, intID, strNo, imgInf))

                If m_dtc IsNot Nothing AndAlso psi.IsShrunkImage Then
                    szImg = psi.OriginalImageSize

                    m_dtc.AddWarn(strDoc, "TABLE_ETC" & vbTab & intID.ToString() & vbTab & strNo,
                                   strImageMark,
                                   DataCheckWarn.CHECK_TYPE.Format,
                                   DataCheckWarn.MEDIUM_TYPE.Both,
                                   DataCheckWarn.WARN_TYPE.Others,
                                   GetStringFormat("图像尺寸是超过规定的{0}×{1}像素的（{2}×{3}），缩小图像并读入。",
                                                   {CInt(2677).ToString(), CInt(4015).ToString(),
                                                    szImg.Width.ToString(), szImg.Height.ToString()}),
                                   Nothing, Nothing, False)
                End If
            End If

            If m_dtc IsNot Nothing AndAlso chk <> IMAGE_NO_CHECK_LEVEL.Ok Then
                If chk = IMAGE_NO_CHECK_LEVEL.Err Then
                    strChk = GetStringFormat("因为它没有为数字{0}在这个软件识别，就被取消了这一形象的读数。",
                                            {strImageMark})
                End If

                m_dtc.AddWarn(strDoc, "TABLE_ETC" & vbTab & intID.ToString() & vbTab & strNo,
                            strImageMark,
                            DataCheckWarn.CHECK_TYPE.Format,
                            DataCheckWarn.MEDIUM_TYPE.Both,
                            DataCheckWarn.WARN_TYPE.Others,
                            strChk,
                            Nothing, Nothing, False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' テキストと項目名を含む権利要求の項番リストを作成
    ''' </summary>
    ''' <param name="strText">権利要求全文</param>
    ''' <returns>項番リスト</returns>
    ''' <remarks></remarks>
    Private Function GetLstFromTxtWithNum(ByVal strText As String, strKey As String) As List(Of KEYWORD_POS)
        Dim intNo As Integer
        Dim intLen As Integer
        Dim lst As List(Of KEYWORD_POS) = New List(Of KEYWORD_POS)
        Dim lstOrder As List(Of KEYWORD_POS) = New List(Of KEYWORD_POS)
        Dim intMax As Integer = 0
        Dim mcs As MatchCollection
        Dim mc As Match
        Dim intPos As Integer
        Dim strNext As String
        Dim strKeyWord As String
        Dim intNext As Integer
        Dim pos As KEYWORD_POS

        '【キーワード+番号】の位置を取得
        mcs = Regex.Matches("" & strText, _
                            Regex.Escape("【" & strKey) + "(\d+)" + Regex.Escape("】"))

        ' Each distinct number is recorded once, with the 1-based position of its first
        ' occurrence. intMax tracks the highest number seen.
        For Each mc In mcs
            If Integer.TryParse(CStr(NullToZero(mc.Groups(1).Value)), intNo) Then
                If lst.Exists(Function(x) x.ID = CStr(intNo)) = False Then
                    strKeyWord = mc.Value
                    intPos = InStr(strText, strKeyWord)

                    If intPos > 0 Then
                        lst.Add(New KEYWORD_POS(CStr(intNo), strKeyWord, intPos))
                        If intNo > intMax Then intMax = intNo
                    End If
                End If
            End If
        Next

        ' After sorting by position, each entry gets the text from after its keyword up to the
        ' next keyword, or to the end for the last one. Example with key K: '【K2】b【K1】a' gives K2
        ' the text 'b' and K1 the text 'a'.
        lst = lst.OrderBy(Function(s) s.Pos).ToList

        ' 各キーワードから次のキーワードまでの文字列を取り出してテキストをセットする
        For i As Integer = 0 To lst.Count - 1
            intPos = lst(i).Pos
            intLen = Len(lst(i).KeyWord)

            If i = lst.Count - 1 Then
                strNext = Mid(strText, intPos + intLen)
            Else
                intNext = lst(i + 1).Pos
                strNext = Mid(strText, intPos + intLen, intNext - intPos - intLen)
            End If

            lst(i) = lst(i).SetText(strNext)
        Next

        ' The output is rebuilt in number order from 1 to intMax, with Pos overwritten by the
        ' number, so the example returns K1 first and then K2.
        For intNo = 1 To intMax
            pos = lst.Find(Function(x) x.ID = CStr(intNo))
            pos.ID = CStr(intNo)
            pos.Pos = intNo

            lstOrder.Add(pos)
        Next

        lstOrder = lstOrder.OrderBy(Function(s) s.Pos).ToList

        Return lstOrder
    End Function

    ''' <summary>
    ''' カギカッコで囲まれている項番を二重の波括弧で囲みに置き換える
    ''' </summary>
    ''' <param name="strText">対象文章</param>
    ''' <param name="strItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReplaceBlacket(ByVal strText As String, strItemKey As String) As String
        Dim str As String
        Dim strPattern As String
        Dim strData As String

        ' With no key, only ASCII digits count as a number. With a key, digits or Chinese numerals
        ' are accepted, followed by optional letters, dots, brackets or dashes. Example: key 图
        ' turns 【图1A】 into {{图1A}}. An empty key turns 【12】 into {{12}} but leaves 【一】 unchanged.
        If strItemKey = "" Then
            strPattern = "\d+"
        Else
            strPattern = "[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*"
        End If

        strData = "" & strText

        '【項目名+項番】を {{項目名+項番}} に置き換える
        str = Regex.Replace(strData,
                            Regex.Escape("【") + "(" + Regex.Escape("" & strItemKey) + strPattern + ")" + Regex.Escape("】"),
                            "{{$1}}")

        Return "" & str
    End Function

    ''' <summary>
    ''' HTMLタグ以外の半角の&lt;&gt;を全角の＜＞に置き換える
    ''' </summary>
    ''' <param name="strText">対象文章</param>
    ''' <returns>変換後文書</returns>
    ''' <remarks>上付き、下付き、画像、下線のタグ以外の半角文字の&lt;&gt;を全角＜＞に置き換える</remarks>
    Private Function ConvNarrowGtLtCharToWide(ByVal strText As String) As String
        Dim lstTag As List(Of KeyValuePair(Of String, String)) =
            New List(Of KeyValuePair(Of String, String))
        Dim mcs As MatchCollection
        Dim mc As Match
        Dim strResult As String = strText
        Dim strMark As String
        Dim strTag As String

        '---- タグを一時的に囲み文字に置き換える
        mcs = Regex.Matches("" & strText,
                            "</?(su[pb]|img|u)[^>]*>",
                            RegexOptions.IgnoreCase)

        ' Each distinct sub, sup, img or u tag is swapped for a numbered placeholder. All
        ' remaining < and > become full-width, and then the tags are put back. Example: 'a<b
        ' <sup>2</sup>' becomes 'a＜b <sup>2</sup>'.
        For Each mc In mcs
            strTag = mc.Value

            If lstTag.Exists(Function(x) x.Key = strTag) = False Then
                strMark = GetStringFormat("＠＄＆％{0}＆％＄＠", {CStr(lstTag.Count)})
                strResult = Replace(strResult, strTag, strMark)
                lstTag.Add(New KeyValuePair(Of String, String)(strTag, strMark))
            End If
        Next

        '--- 置き換え
        strResult = Replace(strResult, "<", "＜")
        strResult = Replace(strResult, ">", "＞")

        '--- 元に置き換え
        For Each tg As KeyValuePair(Of String, String) In lstTag
            strResult = Replace(strResult, tg.Value, tg.Key)
        Next

        Return strResult
    End Function
#End Region

#Region "Worker変換"
    ''' <summary>
    ''' ドキュメント変換処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConvDocToHTML()
        Dim wApp As Object = Nothing
        Dim objDocs As Object = Nothing
        Dim objDoc As Object = Nothing
        Dim blnError As Boolean = False
        Dim objSelection As Object = Nothing
        Dim objRange As Object = Nothing
        Dim objFont As Object = Nothing
        Dim objInlineShapes As Object = Nothing
        Dim objInlineShape As Object = Nothing
        Dim objRange1 As Object = Nothing
        Dim objRangeOLE As Object = Nothing
        Dim objDocument As Object = Nothing
        Dim objDocWindow As Object = Nothing
        Dim objSelection2 As Object = Nothing
        Dim objWindow As Object = Nothing
        Dim objView As Object = Nothing
        Dim objActivePane As Object = Nothing
        Dim objView2 As Object = Nothing
        Dim objSection As Object
        Dim objHeader As Object
        Dim objHeaderRange As Object
        Dim strVsdWork As String
        Dim intOleCnt As Integer
        Dim strPageSetup As String = ""

        Try
            Using objTemp As New clsUtil_CW.TempFolder
                ' The input is copied into a temp folder under a new name, and the copy is
                ' inserted into a new Word document. Word never opens or saves the user's file
                ' itself.
                Dim strTempDocFile As String = objTemp.CopyFile(m_strDocFile, objTemp.ID + IO.Path.GetExtension(m_strDocFile))

                Try
                    Try
                        '起動中のWordを取得します。
                        wApp = GetObject(Nothing, "Word.Application")
                        wApp.WindowState = 0
                    Catch ex As Exception
                        '起動中のWordがない場合は新規に作成し、終了時にQuitするためのフラグを立てます。
                        wApp = CreateObject("Word.Application")
                        ' blnError marks a Word instance started here, which is quit in the
                        ' Finally; an instance that was already running only gets DisplayAlerts
                        ' restored. The flag is also set when closing the document fails.
                        blnError = True
                    End Try

                    'メッセージを非表示にします。
                    wApp.DisplayAlerts = False
                    ' strPageSetup records the last step reached and is logged with any error,
                    ' showing where the automation stopped.
                    strPageSetup = "1"

                    'ドキュメントコレクションを取得します
                    objDocs = wApp.Documents
                    strPageSetup = "2"

                    '新規ドキュメントを追加します。
                    objDoc = objDocs.Add()
                    strPageSetup = "3"

                    '選択範囲を取得します。
                    objSelection = wApp.Selection
                    strPageSetup = "4"

                    '引数のファイルを挿入します
                    objSelection.InsertFile(strTempDocFile)
                    strPageSetup = "5"

                    '挿入したドキュメント全体の範囲を取得します
                    objRange = objDoc.Content()
                    strPageSetup = "6"

                    '文字の上下位置をリセットします
                    objFont = objRange.Font
                    strPageSetup = "7"

                    ' Position is set to 0 for the whole inserted content before it is saved as
                    ' HTML.
                    objFont.Position = 0
                    strPageSetup = "7.0"

                    ' Overtype is switched off so the TypeText calls below insert text rather than
                    ' overwrite it.
                    If wApp.Options.Overtype Then
                        '挿入モードに戻す
                        wApp.Options.Overtype = False
                    End If

                    Dim strText As String = ""
                    Dim intInfo As Integer = 0
                    Dim strHeader As String

                    'ヘッダーの文字列を本文に挿入します
                    objSelection.GoTo(What:=0, Which:=1)
                    ' Header text of every section is typed into the body, followed by a line
                    ' feed, at the place selected by GoTo with the Information(3) value as Count.
                    ' Empty headers are skipped, and so is a header equal to the one inserted just
                    ' before it, so two consecutive sections with the same header add it once.
                    For Each objSection In objDoc.Sections
                        For Each objHeader In objSection.Headers
                            objHeaderRange = Nothing
                            objHeaderRange = objHeader.Range
                            intInfo = objHeaderRange.Information(3)
                            MRComObject(objHeaderRange)

                            strHeader = objHeader.Range.Text.Trim()

                            If strHeader.Length > 0 AndAlso strText <> strHeader Then
                                objSelection.GoTo(What:=1, Which:=1, Count:=intInfo)
                                objSelection.TypeText(strHeader + vbLf)
                                strText = strHeader
                            End If

                            MRComObject(objHeader)
                        Next
                    Next

                    If m_blnReqImages Then
                        Dim dicPdfImg As Dictionary(Of Integer, Size) = New Dictionary(Of Integer, Size)

                        strPageSetup = "7.1"
                        objInlineShapes = objRange.InlineShapes
                        intOleCnt = 0
                        For Each objInlineShape In objInlineShapes
                            ' For each embedded OLE object (inline shape type 1), a pixel size is
                            ' computed and a numbered marker is written at the start of its range.
                            ' Example: a shape 72 wide and 144 high gives height floor(144 × 25.4
                            ' / 18360 × 4015) = 799 and width floor(799 × 72 / 144) = 399.
                            If objInlineShape.Type = 1 Then
                                ' 埋め込みOLEオブジェクトの場合
                                intOleCnt += 1
                                objRange1 = objInlineShape.Range
                                Dim sngWidth1 As Single = objInlineShape.Width
                                Dim sngHeight1 As Single = objInlineShape.Height
                                Dim intHeight1 As Integer = CInt(Math.Floor(sngHeight1 * 25.4 / 18360.0 * 4015.0))
                                Dim intWidth1 As Integer = CInt(Math.Floor(intHeight1 * sngWidth1 / sngHeight1))

                                dicPdfImg.Add(intOleCnt,
                                                New Size(intWidth1, intHeight1))

                                objRange1.Collapse(1)
                                objRange1.Text = GetStringFormat(OLE_MARK_FMT, {intOleCnt.ToString()})

                                MRComObject(objRange1)

                            End If
                            MRComObject(objInlineShape)
                        Next

                        strPageSetup = "7.2"
                        ' Only when at least one OLE object was found is the content copied into a
                        ' new document, saved as .docx (format 12) and unpacked, so the OLE
                        ' preview images can be read from the package.
                        If intOleCnt > 0 Then
                            m_blnExistOLE = True

                            'OLEの画像を取得するため、docxとして保存します
                            objRangeOLE = objSelection.Range
                            objSelection.WholeStory()
                            objSelection.Copy()
                            objDocument = objDocs.Add()
                            objDocWindow = objDocument.ActiveWindow()

                            strVsdWork = IO.Path.Combine(m_strWorkPath, "test.docx")
                            objSelection2 = objDocWindow.Selection
                            objSelection2.Paste()
                            objDocument.SaveAs(FileName:=strVsdWork, FileFormat:=12)
                            objDocument.Close(0)
                            objRangeOLE.Select()

                            ' 解凍
                            System.IO.Compression.ZipFile.ExtractToDirectory(strVsdWork, m_strWorkPath)
                            Dim dw As DataSet = New DataSet()

                            ' The relationship table maps IDs to targets, and only emf and png
                            ' targets are kept, the first row per ID winning. Paths are stored
                            ' relative to the unpacked folder, so a target media/image1.emf
                            ' becomes word\media\image1.emf.
                            dw.ReadXml(IO.Path.Combine(m_strWorkPath, "word\_rels\document.xml.rels"))
                            Dim dtRels As DataTable
                            dtRels = dw.Tables.Item("Relationship")
                            Dim drRels() As DataRow = (From r As DataRow In dtRels.Rows
                                                       Where Regex.IsMatch("" & r("Target"),
                                                                           "\.(emf|png)$",
                                                                           RegexOptions.IgnoreCase)).ToArray()

                            Dim dicImgFiles As Dictionary(Of String, String) = New Dictionary(Of String, String)

                            For Each drRel As DataRow In drRels

                                Dim strRelId As String = "" & drRel("Id")

                                If dicImgFiles.ContainsKey(strRelId) = False Then
                                    Dim strFile As String = IO.Path.Combine("word", Replace("" & drRel("Target"), "/", "\"))

                                    dicImgFiles.Add(strRelId, strFile)
                                End If
                            Next

                            Dim strXml As String = Nothing
                            Using sr As New IO.StreamReader(IO.Path.Combine(m_strWorkPath, "word\document.xml"))
                                strXml = sr.ReadToEnd()
                            End Using

                            ' v:imagedata tags are wrapped in marker text before all XML tags and
                            ' line breaks are stripped. The text then holds each OLE marker
                            ' followed by the imagedata attributes naming its relationship ID.
                            ' Field instructions are removed first so their text does not sit
                            ' between the two.
                            strXml = Regex.Replace("" & strXml,
                                                   "<v:imagedata\s+([^>]+)>",
                                                   "＃＄％＆＃＄％＆$1＆＃％＄＆＃％＄",
                                                   RegexOptions.IgnoreCase)

                            strXml = Regex.Replace("" & strXml,
                                                  "<w:instrText(\s+([^>]+))?>[\s\S]*?</w:instrText>",
                                                  "")

                            strXml = Regex.Replace("" & strXml,
                                                   "<[^>]+>",
                                                   "",
                                                   RegexOptions.IgnoreCase)

                            strXml = Replace(strXml, vbLf, "")
                            strXml = Replace(strXml, vbCr, "")

                            Dim strImgWorkPath As String = IO.Path.Combine(m_strWorkPath, OLE_IMG_PATH)

                            CreateDir(strImgWorkPath)

                            ' Each OLE marker number found before an imagedata marker is matched
                            ' to its size from the first pass and, through r:id, to its image
                            ' file. EMF files are rendered by SaveOLEImage at that size and PNG
                            ' files are copied, both ending up as images\oleN.png.
                            Dim mcOle As MatchCollection = Regex.Matches("" & strXml,
                                                                         GetStringFormat(OLE_MARK_FMT, {"([0-9]+)"}) + "\s*(＃＄％＆＃＄％＆.+?＆＃％＄＆＃％＄)")

                            For Each mcOleImg As Match In mcOle
                                Dim strOleID As String = mcOleImg.Groups(1).Value

                                Dim intOleId As Integer = 0

                                If Integer.TryParse(strOleID, intOleId) AndAlso dicPdfImg.ContainsKey(intOleId) Then
                                    Dim szImgOLE As Size = dicPdfImg.Item(intOleId)
                                    Dim strXml1 As String = mcOleImg.Groups(2).Value
                                    Dim mc1 As Match = Regex.Match("" & strXml1,
                                                                   "r:id=""([^""]+)""")

                                    If mc1.Success Then
                                        Dim strRelId As String = mc1.Groups(1).Value

                                        If dicImgFiles.ContainsKey(strRelId) Then
                                            Dim strFile1 As String = IO.Path.Combine(m_strWorkPath, dicImgFiles.Item(strRelId))
                                            If IO.File.Exists(strFile1) Then
                                                If LCase(IO.Path.GetExtension(strFile1)) = ".emf" Then
                                                    SaveOLEImage(strFile1, strImgWorkPath, intOleId, szImgOLE)
                                                Else
                                                    Dim strTarget As String = IO.Path.Combine(strImgWorkPath, OLE_IMG_FILE_PRE + intOleId.ToString() + ".png")
                                                    IO.File.Copy(strFile1, strTarget, True)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' After their images are saved, the OLE objects are deleted from the
                            ' document, so the HTML export holds only the markers.
                            For Each objInlineShape In objInlineShapes
                                If objInlineShape.Type = 1 Then
                                    objInlineShape.Delete()
                                End If
                                MRComObject(objInlineShape)
                            Next
                        End If
                    End If

                    strPageSetup = "8"
                    ' The document is saved as HTML (format 8) to m_strHtmlFile, which
                    ' GetDataFromDocFile then reads.
                    objDoc.SaveAs(FileName:=m_strHtmlFile, FileFormat:=8)
                    strPageSetup = "8.5"
                    ' The view type is then set to 3: on the active pane's view when SplitSpecial
                    ' is 0, otherwise on the window's view.
                    objWindow = wApp.ActiveWindow
                    objView = objWindow.View
                    objActivePane = objWindow.ActivePane
                    objView2 = objActivePane.View
                    If objView.SplitSpecial = 0 Then
                        objView2.Type = 3
                    Else
                        objView.Type = 3
                    End If

                Finally
                    ' COM objects are released in reverse order of use. The document is closed
                    ' without saving, and Word is quit only when it was started here or closing
                    ' failed.
                    If wApp IsNot Nothing Then
                        MRComObject(objView2)
                        MRComObject(objActivePane)
                        MRComObject(objView)
                        MRComObject(objWindow)
                        MRComObject(objSelection2)
                        MRComObject(objDocWindow)
                        MRComObject(objDocument)
                        MRComObject(objRange1)
                        MRComObject(objInlineShape)
                        MRComObject(objInlineShapes)
                        MRComObject(objFont)
                        MRComObject(objRange)
                        MRComObject(objSelection)

                        strPageSetup = "9"
                        If objDoc IsNot Nothing Then
                            Try
                                strPageSetup = "10"
                                objDoc.Close(False)
                            Catch ex As Exception
                                blnError = True

                                WriteLog("clsDocText.ConvDocToHTML",
                                         ERR_LEVEL.ERR,
                                         ex.ToString() + vbCrLf +
                                         "No:" + strPageSetup)
                            End Try
                        End If

                        strPageSetup = "11"
                        MRComObject(objDoc)

                        strPageSetup = "12"
                        MRComObject(objDocs)

                        If blnError Then
                            strPageSetup = "13"
                            wApp.Quit()
                        Else
                            strPageSetup = "14"
                            wApp.DisplayAlerts = True
                        End If

                        strPageSetup = "15"
                        MRComObject(wApp)
                    End If

                End Try
            End Using
        Catch ex As Exception
            ' Errors are logged with the step marker and stored in m_exConvert. This method may
            ' run on a worker thread, where GetDataFromDocFile could not catch a thrown exception.
            WriteLog("clsDocText.ConvDocToHTML",
                     ERR_LEVEL.ERR,
                     ex.ToString() + vbCrLf +
                     "No:" + strPageSetup)

            m_exConvert = ex
        End Try
    End Sub

    ''' <summary>
    ''' OLEの画像を保存
    ''' </summary>
    ''' <param name="strOLEFile">OLEの画像が保存されているEMFファイル</param>
    ''' <param name="strSavePath">保存フォルダーパス</param>
    ''' <param name="intOLEId">OLEの画像のID</param>
    ''' <remarks></remarks>
    Private Sub SaveOLEImage(ByVal strOLEFile As String, strSavePath As String, intOLEId As Integer, siz As Size)

        Dim intWidth As Integer = siz.Width
        Dim intHeight As Integer = siz.Height

        ' The EMF is drawn, stretched to the pixel size computed in ConvDocToHTML, onto a white
        ' 24-bit canvas and saved as oleN.png in the images folder. For example, ID 2 gives
        ' ole2.png, the name the OLE img tags point to.
        Using bmp As Bitmap = New Bitmap(intWidth, intHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

            Using gr As Graphics = Graphics.FromImage(bmp)
                gr.Clear(Color.White)

                Using emf As New Imaging.Metafile(strOLEFile)
                    gr.DrawImage(emf, 0, 0, intWidth, intHeight)
                End Using

            End Using

            Dim strTempImgFile As String = System.IO.Path.Combine(strSavePath, OLE_IMG_FILE_PRE + intOLEId.ToString() + ".png")
            bmp.Save(strTempImgFile, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' PDFのページを元に画像を作成する
    ''' </summary>
    ''' <param name="dicPageBmp">PDFから読み解いてビットマップのディクショナリ</param>
    ''' <param name="strPdfPath">PDFのフルパス</param>
    ''' <param name="strWorkPath">作業パス</param>
    ''' <param name="strSaveImgFile">保存ファイル</param>
    ''' <param name="intPage">ページ番号</param>
    ''' <param name="recImg">対象画像の領域</param>
    ''' <param name="intWidth">保存する幅</param>
    ''' <param name="intHeight">保存する高さ</param>
    ''' <remarks>
    ''' 埋め込み済みのPDFだと取り出せないので、非効率だがこの方法を実施する
    ''' </remarks>
    Private Sub GetImageInPdfPage(ByVal dicPageBmp As Dictionary(Of Integer, Bitmap),
                                  ByVal strPdfPath As String,
                                  ByVal strWorkPath As String,
                                  ByVal strSaveImgFile As String,
                                  ByVal intPage As Integer,
                                  ByVal recImg As RectangleF,
                                  Optional ByVal intWidth As Integer = 0,
                                  Optional ByVal intHeight As Integer = 0)

        ' Nothing happens when no Ghostscript executable was found when the first instance was
        ' created.
        If m_strGSExePath <> "" Then
            Dim bmpImg As Bitmap = Nothing
            Dim strImgPage As String
            Dim strArg As String
            Dim sti As ProcessStartInfo
            Dim ps As Process
            Dim srStdOut As System.IO.StreamReader
            Dim strStdOut As String
            Dim intExitCode As Integer
            Dim intSaveWidth As Integer
            Dim intSaveHeight As Integer
            Dim iSrcLeft As Integer
            Dim iSrcTop As Integer

            ' Rendered pages are cached in dicPageBmp by page number, so each page is rendered
            ' once per dictionary, and the bitmaps stay in the caller's dictionary.
            If dicPageBmp.ContainsKey(intPage) Then
                bmpImg = dicPageBmp(intPage)
            End If

            If bmpImg Is Nothing Then

                strImgPage = System.IO.Path.Combine(strWorkPath,
                                                    String.Format("page_{0}.png", intPage))

                ' Ghostscript renders only one page, since first and last page are both intPage,
                ' at 300 dpi to page_N.png in the work folder.
                strArg = String.Format(GS_ARGUMENT,
                                        strPdfPath,
                                        strImgPage,
                                        intPage)

                sti = New ProcessStartInfo(m_strGSExePath)
                sti.Arguments = strArg
                sti.UseShellExecute = False
                sti.RedirectStandardOutput = True
                sti.CreateNoWindow = True

                ps = Process.Start(sti)

                ' Standard output is read to the end before WaitForExit, so a full output pipe
                ' cannot hold up the process.
                srStdOut = ps.StandardOutput
                strStdOut = srStdOut.ReadToEnd()
                ps.WaitForExit()

                intExitCode = ps.ExitCode
                ps.Dispose()

                ' A non-zero exit code is logged with Ghostscript's output and raised as
                ' ApplicationException.
                If intExitCode = 0 Then
                    bmpImg = New Bitmap(strImgPage)
                    dicPageBmp.Add(intPage, bmpImg)
                Else
                    Dim strErr As String =
                        "Ghostscript Error" & vbCrLf _
                            & strStdOut

                    WriteLog("clsDocText.ConvPdfToHTML",
                             ERR_LEVEL.WAR,
                             strErr)
                    Throw New ApplicationException("发生了GhostScript错误。")

                End If
            End If

            ' A zero or negative target size falls back to the area's size, rounded by CInt.
            If intWidth <= 0 Then
                intWidth = CInt(recImg.Width)
            End If

            If intHeight <= 0 Then
                intHeight = CInt(recImg.Height)
            End If

            ' An empty area ends the call here without writing a file.
            If recImg = Nothing Then
                Exit Sub
            End If

            '追加画像上下左右2ドット
            intSaveWidth = CInt(Math.Ceiling((recImg.Width + 4) * 4.17F))
            intSaveHeight = CInt(Math.Ceiling((recImg.Height + 4) * 4.17F))
            iSrcLeft = CInt(Math.Floor(recImg.X * 4.17F))
            ' The area is padded and scaled by 4.17 into page pixels, with Y counted up from the
            ' bottom of the page bitmap. Example: area (10, 20, 100, 50) on a page 3300 pixels
            ' high gives a 434 × 226 crop (ceil(104 × 4.17) by ceil(54 × 4.17)). The crop starts
            ' at left floor(41.7) = 41 and top 3300 − 83 − 226 + 2 = 2993.
            iSrcTop = CInt(bmpImg.Height - Math.Floor(recImg.Y * 4.17F) - intSaveHeight + 2)

            Using bmpSaveImg As New Bitmap(intSaveWidth,
                                            intSaveHeight,
                                            System.Drawing.Imaging.PixelFormat.Format24bppRgb)

                Using gr As Graphics = Graphics.FromImage(bmpSaveImg)
                    gr.Clear(Color.White)

                    ' The crop is drawn onto a white canvas of the same size, then resized to
                    ' intWidth × intHeight and saved as PNG.
                    gr.DrawImage(bmpImg,
                                  New Rectangle(Point.Empty, bmpSaveImg.Size),
                                  New Rectangle(iSrcLeft, iSrcTop, intSaveWidth, intSaveHeight),
                                  GraphicsUnit.Pixel)

                End Using

                Using blowImg As New Bitmap(bmpSaveImg, intWidth, intHeight)
                    blowImg.Save(strSaveImgFile, ImageFormat.Png)
                End Using
            End Using

        End If

    End Sub

    ''' <summary>
    ''' PDF内の画像のファイル名書式作成
    ''' </summary>
    ''' <returns>ファイル名書式</returns>
    ''' <remarks></remarks>
    Private Function GetPdfImageFilePtn(intPage As Integer) As String
        ' Returns a format string with the page number filled in and {0} left for the image index;
        ' page 3 gives img_3_{0}.png.
        Return GetStringFormat("img_{0}.png", {intPage.ToString() + "_{0}"})
    End Function
#End Region

#Region "OLE画像ファイル一覧の取得"
    ''' <summary>
    ''' OLE画像ファイル一覧の取得 (スレッド用)
    ''' </summary>
    ''' <param name="strImgFile">EMFファイル名</param>
    ''' <returns>一時ファイル（画像）一覧</returns>
    ''' <remarks></remarks>
    Private Function GetTempImageFileList(strImgFile As String) As List(Of clsUtil_CW.TempFile)
        ' The input and the result pass through the _Th fields because the work runs on a separate
        ' thread that this method starts and joins. Calls must not overlap, since a second call
        ' would overwrite those fields.
        m_lstTmpImg_Th = Nothing
        m_strImgFile_Th = strImgFile

        Dim thImg As New Threading.Thread(AddressOf GetTempImageFileList_Th)
        thImg.IsBackground = True
        thImg.Start()
        thImg.Join()

        Return m_lstTmpImg_Th
    End Function

    ''' <summary>
    ''' OLE画像ファイル一覧の取得 (スレッド)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTempImageFileList_Th()
        Try
            ' Any failure gives an empty list, which makes the later page lookup in
            ' GetImageListOnXML fail and the link be removed. The Finally shuts down the
            ' dispatcher of this worker thread.
            m_lstTmpImg_Th = clsPatStory_Common_CW_BL.GetTempImageFileList(m_strImgFile_Th)
        Catch ex As Exception
            m_lstTmpImg_Th = New List(Of clsUtil_CW.TempFile)
        Finally
            System.Windows.Threading.Dispatcher.CurrentDispatcher.InvokeShutdown()
        End Try

    End Sub
#End Region

End Class

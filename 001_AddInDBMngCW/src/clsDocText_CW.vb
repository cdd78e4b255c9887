' Extracts the text and images of a patent document from a Word, HTML, XML or plain-text file, and
' splits the text into application, claim, summary, specification, figure and summary-figure
' sections. Word files are first saved as HTML by automating Word in ConvDocToHTML. HTML and XML
' are loaded into a WebBrowser control hosted on this form and flattened to text. Every path ends
' in GetDataFromText, which marks section headings and fills the per-section fields. Images found
' while flattening collect in m_lstDocImg and move into the figure or table-etc lists when their
' section is processed. SetInit clears all results at the start of each load.
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports AddInDBMng_CW.PatStoryCommon
Imports Microsoft.Win32
Imports System.IO.Compression
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL
Imports AddInDBMng_CW.clsPatStory_DocCommon_CW
Imports AddInDBMng_CW.clsUtil_CW
Imports AddInDBMng_CW.clsLog_CW
Imports AddInDBMng_CW.clsPatStory_Exception_CW

''' <summary>
''' The class is a Form so that it can host the WebBrowser control that parses HTML and XML, and the
''' tim timer whose Tick handler bounds each page load. It is used as a parser object; the form is
''' never shown in this code.
''' </summary>
Public Class clsDocText_CW
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Pairs an img tag taken from HTML with the rectangle parsed from that tag's value attribute.
    ''' GetPdfImageRectDic builds a dictionary of these keyed by the tag's integer id.
    ''' </summary>
    Private Structure PDF_IMAGE_INFO
        Dim ImageTag As String
        Dim ImageRect As RectangleF
        Public Sub New(strImgTag As String, recImg As RectangleF)
            ImageTag = strImgTag
            ImageRect = recImg
        End Sub

    End Structure


    ''' <summary>
    ''' One recognised caption for an image, used only in GetImageList. Being a structure,
    ''' List.Contains compares it by field values, so a second caption with the same type, number
    ''' and file counts as a duplicate.
    ''' </summary>
    Private Structure IMAGE_INFO
        Dim Type As PSDocImage.IMAGE_TYPE
        Dim No As String
        Dim ImageFile As String
        Public Sub New(typ As PSDocImage.IMAGE_TYPE, strNo As String, strImageFile As String)
            Type = typ
            No = strNo
            ImageFile = strImageFile
        End Sub
    End Structure

    ''' <summary>
    ''' One image taken from the document: its kind (figure, table, chemical formula, math), caption
    ''' number, and a temp file holding the pixels. The first constructor reads an image file from
    ''' disk and normalises it. The second wraps a temp file that already exists, which is how
    ''' GetImageListOnXML builds images from TIFF pages.
    ''' </summary>
    Public Class PSDocImage
        Private m_imgType As IMAGE_TYPE
        Private m_strFileID As String
        Private m_strLocalFileName As String = ""
        Private m_strImageNo As String
        ''' <summary>
        ''' Temp copy of the image. The first constructor may swap it for a re-encoded PNG,
        ''' disposing the earlier temp file. It stays Nothing when the source file was missing, and
        ''' callers test for that before using the image.
        ''' </summary>
        Private m_tmpFile As clsUtil_CW.TempFile
        Private m_strDocID As String = ""
        ''' <summary>
        ''' Size after transparency was turned to white but before shrinking. SaveFigureTempImage
        ''' and SaveTableEtcTempImage put it in the "image was reduced" warning.
        ''' </summary>
        Private m_sizOrgImg As Size = Size.Empty
        Private m_sizImg As Size = Size.Empty
        ''' <summary>
        ''' True when the unshrunk size fails IsWithIn400dpi(size, True). Only the first constructor
        ''' sets it; images from the second constructor report False.
        ''' </summary>
        Private m_blnShrunk As Boolean = False

        Public Enum IMAGE_TYPE As Integer
            Figure
            Table
            Chem
            Math
            Math2
            Unknown
        End Enum

        ''' <summary>
        ''' Builds the image from a file on disk. GetTempImageFile writes a white-background,
        ''' possibly shrunk and rotated PNG. The format of that temp file is then read back: GIF and
        ''' JPEG keep the file and get ".gif" or ".jpg"; any other format is saved again as PNG into
        ''' a new temp file with ".png". LocalFileName is the file ID plus that extension, for
        ''' example "img_0003" becomes "img_0003.png". If the source file is missing, TempFile stays
        ''' Nothing and LocalFileName stays empty.
        ''' </summary>
        Public Sub New(imgType As IMAGE_TYPE, strFileID As String, strFileName As String, strImageNo As String)
            Dim strExt As String = ""
            Dim tmpOrg As clsUtil_CW.TempFile = Nothing

            m_imgType = imgType
            m_strFileID = strFileID
            m_strImageNo = Trim(strImageNo)
            m_tmpFile = GetTempImageFile(strFileName)
            If Not m_tmpFile Is Nothing Then
                ' The Using block must end before m_tmpFile.Dispose below, because a Bitmap loaded
                ' from a file keeps that file locked until the Bitmap is disposed.
                Using bmp = New Bitmap(m_tmpFile.FileName)
                    If bmp.RawFormat.Equals(ImageFormat.Gif) Then
                        strExt = ".gif"
                    ElseIf bmp.RawFormat.Equals(ImageFormat.Jpeg) Then
                        strExt = ".jpg"
                    Else
                        tmpOrg = New clsUtil_CW.TempFile("", False)
                        bmp.Save(tmpOrg.FileName, ImageFormat.Png)
                        strExt = ".png"
                    End If
                End Using
                If Not tmpOrg Is Nothing Then
                    m_tmpFile.Dispose()
                    m_tmpFile = tmpOrg
                End If
                m_strLocalFileName = strFileID + strExt
            End If
        End Sub

        ''' <summary>
        ''' Wraps an existing temp file. The file ID is the local name without its extension, so
        ''' "img_0000.png" gives FileID "img_0000"; GetImageListOnXML relies on this when it
        ''' searches by FileID to reuse an image. The size fields stay empty and IsShrunkImage stays
        ''' False.
        ''' </summary>
        Public Sub New(imgType As IMAGE_TYPE, strLocalFileName As String, tmpFile As clsUtil_CW.TempFile, strImageNo As String)
            m_imgType = imgType
            m_strLocalFileName = strLocalFileName
            m_strFileID = Path.GetFileNameWithoutExtension(strLocalFileName)
            m_strImageNo = Trim(strImageNo)
            m_tmpFile = tmpFile
        End Sub

        Public ReadOnly Property LocalFileName() As String
            Get
                Return m_strLocalFileName
            End Get
        End Property

        Public ReadOnly Property ImageNo() As String
            Get
                Return m_strImageNo
            End Get
        End Property

        Public ReadOnly Property TempFile() As clsUtil_CW.TempFile
            Get
                Return m_tmpFile
            End Get
        End Property

        Public ReadOnly Property ImageType() As IMAGE_TYPE
            Get
                Return m_imgType
            End Get
        End Property

        Public Property DocID As String
            Get
                Return m_strDocID
            End Get
            Set(strDocID As String)
                m_strDocID = strDocID
            End Set
        End Property

        Public ReadOnly Property FileID() As String
            Get
                Return m_strFileID
            End Get
        End Property

        Public ReadOnly Property IsShrunkImage() As Boolean
            Get
                Return m_blnShrunk
            End Get
        End Property

        Public ReadOnly Property OriginalImageSize() As Size
            Get
                Return m_sizOrgImg
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the path is empty or the file does not exist. Otherwise it converts
        ''' transparency to white, records that size and whether it is over the limit, and shrinks
        ''' with ShrinkImage(…, 0, 0). If the shrunk size still fails IsWithIn400dpi(size, False),
        ''' it rotates the bitmap 270 degrees. The result is saved as PNG into a new temp file. The
        ''' nested Using blocks release every intermediate bitmap before returning.
        ''' </summary>
        Private Function GetTempImageFile(strImage As String) As clsUtil_CW.TempFile
            Dim tmpImage As clsUtil_CW.TempFile = Nothing

            If Not strImage = "" AndAlso File.Exists(strImage) Then
                Using bmpOrg As New Bitmap(strImage)
                    Using bmpShrink As Bitmap = clsPatStory_Common_CW_BL.ConvTransparentToWhite(bmpOrg, False)
                        m_sizOrgImg = bmpShrink.Size
                        m_blnShrunk = Not clsPatStory_Common_CW_BL.IsWithIn400dpi(m_sizOrgImg, True)
                        Using bmp As Bitmap = clsPatStory_Common_CW_BL.ShrinkImage(bmpShrink, 0, 0)
                            m_sizImg = bmp.Size
                            If Not clsPatStory_Common_CW_BL.IsWithIn400dpi(m_sizImg, False) Then
                                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            End If

                            tmpImage = New clsUtil_CW.TempFile("", False)
                            bmp.Save(tmpImage.FileName, ImageFormat.Png)
                        End Using
                    End Using
                End Using
            End If
            Return tmpImage
        End Function
    End Class

    ''' <summary>
    ''' Returns the live list of images from the latest load. SetInit replaces it with a new list,
    ''' so a reference kept by a caller is not cleared by the next load.
    ''' </summary>
    Public ReadOnly Property DocImageList() As List(Of PSDocImage)
        Get
            Return m_lstDocImg
        End Get
    End Property

    ''' <summary>
    ''' Holds an image tag, its rectangle and its file, and can tell whether two image rectangles
    ''' form one vertical strip.
    ''' </summary>
    Private Class PDFImageInfo
        Private m_strImgTag As String = ""
        Private m_recArea As RectangleF
        Private m_strImgFile As String = ""
        Public Sub New(strImgTag As String, recArea As RectangleF, strImgFile As String)
            m_strImgTag = strImgTag
            m_recArea = recArea
            m_strImgFile = strImgFile
        End Sub

        Public ReadOnly Property ImageTag() As String
            Get
                Return m_strImgTag
            End Get
        End Property

        Public ReadOnly Property Area() As RectangleF
            Get
                Return m_recArea
            End Get
        End Property

        Public ReadOnly Property ImageFile() As String
            Get
                Return m_strImgFile
            End Get
        End Property

        ''' <summary>
        ''' True when the two rectangles share an X position and a width, and one rectangle's bottom
        ''' edge meets the other's top edge, in either order. For example, A = (10, 20, 100, 50) and
        ''' B = (10.5, 70.4, 100, 30): the X values differ by 0.5, the widths are equal, and A's
        ''' bottom 20 + 50 = 70 is 0.4 from B's top, so the result is True.
        ''' </summary>
        Public Function IsSequentialImage(inf As PDFImageInfo) As Boolean
            If NearlyEqual(m_recArea.X, inf.Area.X) AndAlso _
                NearlyEqual(m_recArea.Width, inf.Area.Width) AndAlso _
                (NearlyEqual(m_recArea.Y + m_recArea.Height, inf.Area.Y) OrElse _
                NearlyEqual(inf.Area.Y + inf.Area.Height, m_recArea.Y)) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function NearlyEqual(sng1 As Single, sng2 As Single) As Boolean
            ' The tolerance is strict: values 1.0 apart count as equal, values 1.1 or more apart
            ' do not.
            Return Math.Abs(sng1 - sng2) < 1.1
        End Function
    End Class

    ''' <summary>
    ''' Seconds allowed for each timed WebBrowser navigation; tim.Interval gets this times 1000,
    ''' that is 60000 ms.
    ''' </summary>
    Private Const HTML_LOAD_TIMEOUT_SEC = 60
    ''' <summary>
    ''' These two markers stand in for "&lt;" and "&gt;" around img tags, so that the tags survive
    ''' the later tag stripping and InnerText reads. They are turned back into real brackets just
    ''' before the text reaches GetDataFromText.
    ''' </summary>
    Private Const DOC_IMAGE_START = "＠＠＃＃IMAGESTART＃＃＠＠"
    Private Const DOC_IMAGE_END = "＆＆％％IMAGEEND％％＆＆"
    ''' <summary>
    ''' GetDataFromText deletes this item from the original text. In each section it drops
    ''' everything up to and including the item.
    ''' </summary>
    Private Const DUMMY_APP_ITEM As String = "【ＤＵＭＭＹ】"
    Private Const DOC_KEY_SPECIFICATION_WITHOUT_FIGINFO As String = "SPECIFICATION_WITHOUT_FIGINFO"
    Private Const DOC_KEY_SPECIFICATION_ONLY_FIGINFO As String = "SPECIFICATION_ONLY_FIGINFO"
    Private Const ITEM_NO_GROUP As String = "NO_GROUP"
    Private Const ITEM_NO_PATTERN = "(?<" + ITEM_NO_GROUP + ">\d+)"
    Private Const ITEM_PATTERN As String = "【[^【】]*】"

    ''' <summary>
    ''' The Ghostscript executable is looked up in the registry by ConfirmAvailablePDFPageToImg. It
    ''' must sit in the same folder as the DLL named by the GS_DLL value.
    ''' </summary>
    Private Const GS_EXE_FILE_NAME = "gswin32c.exe"
    Private Const GS_REG_PATH_BASE = "SOFTWARE\GPL Ghostscript"
    Private Const GS_DLL_KEY = "GS_DLL"
    Private Const GS_LIB_KEY = "GS_LIB"
    ''' <summary>
    ''' {0} is the PDF path, {1} the PNG output path, and {2} the page number. Because {2} is used
    ''' for both the first and the last page, each run renders one page, at 300 dpi with alpha.
    ''' </summary>
    Private Const GS_ARGUMENT = "-dSAFER -dBATCH -dNOPAUSE -dFirstPage={2} -dLastPage={2} -sDEVICE=pngalpha -r300 -sOutputFile=""{1}"" ""{0}"""
    ''' <summary>
    ''' ConvDocToHTML writes this marker into the Word text, with a 1-based number, just before each
    ''' embedded OLE object. GetDataFromHtml later swaps the marker for an img tag.
    ''' </summary>
    Private Const OLE_MARK_FMT As String = "＝＃＠＄％＝＃＠＄％{0}％＄＠＃＝％＄＠＃＝"
    Private Const OLE_IMG_FILE_PRE = "ole"
    Private Const OLE_IMG_PATH As String = "images"
    ''' <summary>
    ''' "$2" refers to the number group of the pattern GetDataFromHtml builds from OLE_MARK_FMT,
    ''' where group 2 is "([0-9]+)". The relative path matches the images folder ConvDocToHTML
    ''' creates next to the exported HTML.
    ''' </summary>
    Private Const OLE_IMG_SRC_PTN As String = "<img src=""./images/ole$2.png"">"

    ''' <summary>
    ''' Shared, so the registry search runs once per process, triggered by the first constructor.
    ''' Later instances reuse m_strGSExePath; an empty value means page rendering is unavailable.
    ''' </summary>
    Private Shared m_blnConfirmedAvailablePDFPageToImg As Boolean = False
    Private Shared m_strGSExePath As String = ""

    Private m_strDocFile As String = ""
    Private m_strHtmlFile As String = ""
    Private m_strWorkPath As String = ""
    Private m_blnExistOLE As Boolean
    Private m_strText As String = ""
    Private m_exConvert As Exception = Nothing
    Private m_blnTimeOut As Boolean
    ''' <summary>
    ''' These flags are passed to clsPatStory_DocCommon_CW.InsertDelimiter when the matching section
    ''' heading is marked.
    ''' </summary>
    Private m_blnExistTokkyoWord, m_blnExistJitsuyoWord, m_blnExistPCTWord, m_blnExistNonPCTWord As Boolean
    Private m_blnExistApplicationDoc, m_blnExistSpecificationDoc, m_blnExistClaimDoc, m_blnExistSummaryDoc, m_blnExistFigureDoc As Boolean
    Private m_htDocName As Hashtable
    Private m_htFormName As Hashtable
    Private m_htItemName As Hashtable
    Private m_strOriginalText As String
    ''' <summary>
    ''' Options for the current load, copied from the arguments of GetDocData by SetInit.
    ''' </summary>
    Private m_blnShowWaitMsg As Boolean = True
    Private m_blnReqImages As Boolean = True
    Private m_blnReqEachDocText As Boolean = True
    Private m_blnConvImageFormat As Boolean = True
    Private m_frmWait As frmWait_CW = Nothing
    Private m_dtc As clsPatStory_DocCommon_CW.DataCheck = Nothing
    Private m_lstDocImg As List(Of PSDocImage)
    Private m_strApplicationText As String = ""
    Private m_strSpecificationText As String = ""
    Private m_strClaimText As String = ""
    Private m_strSummaryText As String = ""
    Private m_strFigureText As String = ""
    Private m_strSummaryFigText As String = ""
    Private m_strPatentName As String = ""
    Private m_strDocumentNo As String = ""
    Private m_blnLoadAsApplication As Boolean = False
    Private m_lstImgFigure, m_lstImgTableEtc As List(Of clsPatStory_DocCommon_CW.DocDataImage)
    ''' <summary>
    ''' Hand-off fields between GetTempImageFileList and the worker thread it starts. Only one such
    ''' call can be in flight per instance.
    ''' </summary>
    Private m_strImgFile_Th As String
    Private m_lstTmpImg_Th As List(Of clsUtil_CW.TempFile)
    Private m_blnExistWordComment As Boolean = False
    Private m_blnExistWordTextBox As Boolean = False
    Private m_blnCheckFigImgID As Boolean = False
    Private m_fdc As clsPatStory_DocCommon_CW.FigureDocCheckForN = Nothing
    ''' <summary>
    ''' The WebBrowser and its controller are created on the first SetInit only, then reused by
    ''' every later load of this instance.
    ''' </summary>
    Private m_blnLoaded As Boolean
    Private wbCtrl As WebBrowserController
    Private wb As WebBrowser
    Private m_frmOwner As Form = Nothing

    ''' <summary>
    ''' If no instance has searched the registry for Ghostscript yet, this constructor does it now,
    ''' so that the first construction pays for that search.
    ''' </summary>
    Public Sub New(Optional blnCheckFigImgID As Boolean = False)
        MyBase.New()
        m_blnLoaded = False
        ' この呼び出しは、Windows フォーム エディタで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_blnCheckFigImgID = blnCheckFigImgID

        If Not m_blnConfirmedAvailablePDFPageToImg Then
            ConfirmAvailablePDFPageToImg()
        End If
    End Sub

    ''' <summary>
    ''' Like the other section properties, this strips &lt;u&gt; and &lt;/u&gt; tags unless
    ''' blnRemoveUnderLine is False. The stored text keeps them.
    ''' </summary>
    Public Overloads ReadOnly Property OriginalText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strOriginalText, blnRemoveUnderLine)
        End Get
    End Property

    Public ReadOnly Property ApplicationText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strApplicationText, blnRemoveUnderLine)
        End Get
    End Property

    Public ReadOnly Property SpecificationText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strSpecificationText, blnRemoveUnderLine)
        End Get
    End Property

    Public ReadOnly Property ClaimText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strClaimText, blnRemoveUnderLine)
        End Get
    End Property

    Public ReadOnly Property SummaryText(Optional blnRemoveUnderLine As Boolean = True) As String
        Get
            Return GetDocText(m_strSummaryText, blnRemoveUnderLine)
        End Get
    End Property

    ''' <summary>
    ''' Takes no argument, so underline tags are always removed from the figure text.
    ''' </summary>
    Public ReadOnly Property FigureText() As String
        Get
            Return GetDocText(m_strFigureText)
        End Get
    End Property

    Public ReadOnly Property SummaryFigText() As String
        Get
            Return GetDocText(m_strSummaryFigText)
        End Get
    End Property

    Public ReadOnly Property PatentName As String
        Get
            Return m_strPatentName
        End Get
    End Property

    Public ReadOnly Property DocumentNo As String
        Get
            Return m_strDocumentNo
        End Get
    End Property

    ''' <summary>
    ''' Joins the document number and the patent name with a full-width slash, for example
    ''' "No1／Name". If only one of them is set, that one is returned alone; if both are empty, the
    ''' result is "".
    ''' </summary>
    Public ReadOnly Property PatentInfo As String
        Get
            Dim strInfo As String = ""

            If Not m_strDocumentNo = "" Then
                strInfo = m_strDocumentNo
            End If
            If Not m_strPatentName = "" Then
                If Not strInfo = "" Then
                    strInfo += "／"
                End If
                strInfo += m_strPatentName
            End If
            Return strInfo
        End Get
    End Property

    Public ReadOnly Property FigureImgList As List(Of clsPatStory_DocCommon_CW.DocDataImage)
        Get
            Return m_lstImgFigure
        End Get
    End Property

    Public ReadOnly Property TableEtcImgList As List(Of clsPatStory_DocCommon_CW.DocDataImage)
        Get
            Return m_lstImgTableEtc
        End Get
    End Property

    Public Property FigureDocCheckResult As clsPatStory_DocCommon_CW.FigureDocCheckForN
        Get
            Return m_fdc
        End Get
        Set(fdc As clsPatStory_DocCommon_CW.FigureDocCheckForN)
            m_fdc = fdc
        End Set
    End Property


    ''' <summary>
    ''' Same as the overload below with no owner form, so the wait window gets Nothing as its owner.
    ''' </summary>
    Public Sub GetDocData(strFile As String, Optional blnReqImages As Boolean = True, Optional blnReqEachDocText As Boolean = True, Optional dtc As clsPatStory_DocCommon_CW.DataCheck = Nothing, Optional blnShowWaitMsg As Boolean = False, Optional blnLoadAsApplication As Boolean = False, Optional blnConvImageFormat As Boolean = True)
        GetDocData(Nothing, strFile, blnReqImages, blnReqEachDocText, dtc, blnShowWaitMsg, blnLoadAsApplication, blnConvImageFormat)
    End Sub

    ''' <summary>
    ''' Chooses a reader by file extension, compared in lower case. Word extensions go through Word
    ''' only when IsAvailableWordFileExt accepts the extension; otherwise the file is read as UTF-8
    ''' text. HTML goes to the browser reader, XML to the XML reader, and any other extension is
    ''' read as text. SetInit runs first, so a failed load leaves the results empty rather than
    ''' holding the previous document.
    ''' </summary>
    Public Sub GetDocData(frmOwner As Form, strFile As String, Optional blnReqImages As Boolean = True, Optional blnReqEachDocText As Boolean = True, Optional dtc As clsPatStory_DocCommon_CW.DataCheck = Nothing, Optional blnShowWaitMsg As Boolean = False, Optional blnLoadAsApplication As Boolean = False, Optional blnConvImageFormat As Boolean = True)
        Dim strExt As String

        SetInit(frmOwner, blnReqImages, blnReqEachDocText, dtc, blnShowWaitMsg, blnLoadAsApplication, blnConvImageFormat)
        strExt = LCase(Path.GetExtension(strFile))
        Select Case strExt
            Case LCase(".doc"), LCase(".docx"), LCase(".docm")
                If IsAvailableWordFileExt(strExt) Then
                    GetDataFromDocFile(strFile)
                Else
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
    ''' Parses text that is already in memory with the default options: images and per-section text
    ''' requested, no DataCheck, no wait window.
    ''' </summary>
    Public Sub GetDocDataFromText(strText As String)
        SetInit()
        GetDataFromText(strText)
    End Sub

    ''' <summary>
    ''' One-shot timeout. It stops the timer and raises the flag that the loading loops in
    ''' GetDataFromHtml and GetDataFromXml poll.
    ''' </summary>
    Private Sub tim_Tick(sender As Object, e As EventArgs) Handles tim.Tick
        tim.Stop()
        m_blnTimeOut = True
    End Sub

    ''' <summary>
    ''' Resets every result field, all lists and tables, and the Word comment and textbox flags, and
    ''' stores the options for this load. The WebBrowser is added to the form's controls only once;
    ''' later loads reuse it.
    ''' </summary>
    Private Sub SetInit(Optional frmOwner As Form = Nothing, Optional blnReqImages As Boolean = True, Optional blnReqEachDocText As Boolean = True, Optional dtc As clsPatStory_DocCommon_CW.DataCheck = Nothing, Optional blnShowWaitMsg As Boolean = False, Optional blnLoadAsApplication As Boolean = False, Optional blnConvImageFormat As Boolean = True)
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
        m_lstImgFigure = New List(Of clsPatStory_DocCommon_CW.DocDataImage)
        m_lstImgTableEtc = New List(Of clsPatStory_DocCommon_CW.DocDataImage)
        m_blnExistWordComment = False
        m_blnExistWordTextBox = False
        m_fdc = Nothing
        m_strWorkPath = ""
        m_blnExistOLE = False

        If Not m_blnLoaded Then
            wb = New WebBrowser
            wb.ScriptErrorsSuppressed = True
            wb.TabStop = False
            wb.Dock = DockStyle.Fill
            Controls.Add(wb)
            wbCtrl = New WebBrowserController(wb)
            ' Page scripts are not run inside the hidden browser.
            wbCtrl.DlControl = WebBrowserController.DLCTL.NO_SCRIPTS
            m_blnLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Splits plain text, possibly with &lt;u&gt;, &lt;sup&gt;, &lt;sub&gt; and &lt;img&gt; tags,
    ''' into sections. It cleans the markup, keeps a full copy as OriginalText, and then, when
    ''' per-section text is requested, marks each section heading with InsertDelimiter. It cuts the
    ''' text at those delimiters and stores each piece in its section field. Along the way it
    ''' collects table-etc and figure images, derives the patent name and document number, and adds
    ''' DataCheck warnings.
    ''' </summary>
    Private Sub GetDataFromText(strText As String)
        Dim strDocText() As String
        Dim i As Integer
        Dim drFrmItem() As DataRow
        Dim blnExist As Boolean
        Dim psi As PSDocImage
        Dim j As Integer
        Dim lstItemText As List(Of KeyValuePair(Of String, String))
        Dim blnFirst As Boolean
        Dim strTitle As String
        Dim strTextFromNS As String
        Dim blnExactDocNo As Boolean
        Dim strItemText As String

        lstItemText = New List(Of KeyValuePair(Of String, String))
        blnExactDocNo = False
        strTitle = ""

        '13:〇書類名、項目名、インデックス自動検出、htmlタグ除去
        strText = Regex.Replace("" + strText, "[－\-]{5,}", "")
        ' Underline, sup/sub and img tags are wrapped as {{{{...}}}} so the two generic tag
        ' strippers below leave them alone. Every other "<" and ">" left after stripping is
        ' escaped, then the wrapped tags are restored. For example "a<b>x</b> < c<sup>2</sup>"
        ' becomes "ax &lt; c<sup>2</sup>". Keep this order: escaping must come after stripping and
        ' before restoring.
        strText = Regex.Replace("" + strText, "<(/?u)>", "{{{{$1}}}}", RegexOptions.IgnoreCase)
        ' Runs of five or more dashes were deleted first.
        strText = Regex.Replace("" + strText, "<(/?su[pb])>", "{{{{$1}}}}", RegexOptions.IgnoreCase)
        strText = Regex.Replace("" + strText, "<(img[^>]*)>", "{{{{$1}}}}", RegexOptions.IgnoreCase)
        strText = Regex.Replace("" + strText, "<[/!][^>]+>", "")
        strText = Regex.Replace("" + strText, "<[A-Za-z\s]+(=[^>]+)?>", "")
        strText = Replace(strText, "<", "&lt;")
        strText = Replace(strText, ">", "&gt;")
        strText = Replace(strText, "{{{{", "<")
        strText = Replace(strText, "}}}}", ">")
        ' The original text keeps image tags. It loses only the dummy item, CR-LF pairs
        ' (normalised to LF), and extra blank lines and surrounding space.
        m_strOriginalText = TrimMultiLine(RemoveIntervalNewLine(ConvCrLfToLf(Replace(strText, DUMMY_APP_ITEM, ""))))
        ' When per-section text is not requested, only OriginalText is filled and every section
        ' field stays empty.
        If m_blnReqEachDocText Then
            ' This removal is case-sensitive, so only lowercase "<img" tags go. Uppercase "<IMG"
            ' tags, such as the ones GetImageList appends, stay in the text for the figure
            ' fallback below and for SaveTableEtcImage.
            strText = Regex.Replace("" + strText, "<img[^>]*>", "")
            strText = ConvCrLfToLf(strText)
            strText = Regex.Replace("" + strText, "\(\d+\)[ \u3000\t]*【", "【")

            strTextFromNS = strText
            ' Finds a "说明书" heading line, then takes the first non-blank token of the next
            ' non-empty line as the patent name. Headings whose remaining text mentions 摘要 or 附图
            ' are ignored. If several headings qualify, the last one wins.
            Dim strPtnDocName As String = "((^|\n)\s*说\s*明\s*书)(?<Dummy1>[^\n]*)(\n+)(\s*\n)*(?<Dummy2>[^\s]*)(\n+)"
            Dim mtchs As MatchCollection = Regex.Matches("" + strTextFromNS, strPtnDocName)
            For Each mtDoc As Match In mtchs
                If Not Regex.Match("" + mtDoc.Groups("Dummy1").Value, "(\s*摘\s*要)|(\s*附\s*图)").Success Then
                    m_strPatentName = mtDoc.Groups("Dummy2").Value
                End If
            Next

            Dim mt As Match
            ' The document-number title is the text after the APPLICATION/DOCUMENT_NO keyword, up
            ' to the next 【 or line end. A colon followed by a space is removed from it.
            Dim strPtnDocInfo As String = "(" + clsPatStory_DocCommon_CW.GetKeyWordPattern("APPLICATION", "DOCUMENT_NO") + ")(?<TITLE>[^【\n]+)"
            strTextFromNS = strText
            mt = Regex.Match("" + strTextFromNS, strPtnDocInfo)
            If mt.Success Then
                strTitle = Regex.Replace("" + mt.Groups("TITLE").Value, ":\s", "")
            End If

            strText = strTextFromNS
            Dim blnFirstTokkyohyo As Boolean = False
            Dim blnFirstClaim As Boolean = False
            Dim blnFirstSummary As Boolean = False
            Dim blnFirstFigure As Boolean = False
            Dim blnFirstIpcInfo As Boolean = False
            ' Each section is tried with its DOC_ keyword pattern first and with the document's
            ' generic keyword pattern second. InsertDelimiter rewrites strText in place, so each
            ' later search sees the markers already inserted. The specification is searched last,
            ' after claims, summary, summary figure and figures.
            Dim strPtn As String = "(^|\n)\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("APPLICATION", "DOC_APPLICATION") + ")\s*(\s|$)"
            mt = Regex.Match("" + strText, strPtn)
            If mt.Success Then
                clsPatStory_DocCommon_CW.InsertDelimiter("APPLICATION", "", mt.Groups("ITEM").Value, True, Nothing, strText, m_blnExistApplicationDoc)
            Else
                strPtn = "(^|\n)\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("APPLICATION") + ")\s*(\s|$)"
                mt = Regex.Match("" + strText, strPtn)
                If mt.Success Then
                    clsPatStory_DocCommon_CW.InsertDelimiter("APPLICATION", "", mt.Groups("ITEM").Value, True, Nothing, strText, blnFirstTokkyohyo, "DOC_APPLICATION")
                End If
            End If

            ' Besides the configured claim keywords, any line containing 权利要求书, optionally
            ' followed by whitespace and a title, counts as the claim heading.
            strPtn = "(^|\n)\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("CLAIM", "DOC_CLAIM") + "|.*?权\s*利\s*要\s*求\s*书([ \u3000\t]+?.+)?)\s*?(\n|$)"
            mt = Regex.Match("" + strText, strPtn)
            If mt.Success Then
                clsPatStory_DocCommon_CW.InsertDelimiter("CLAIM", "", mt.Groups("ITEM").Value, True, Nothing, strText, m_blnExistClaimDoc, "DOC_CLAIM")
            Else
                strPtn = "(^|[\n【])\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("CLAIM") + ")\s*([\s】]|$)"
                mt = Regex.Match("" + strText, strPtn)
                If mt.Success Then
                    clsPatStory_DocCommon_CW.InsertDelimiter("CLAIM", "", mt.Groups("ITEM").Value, True, Nothing, strText, blnFirstTokkyohyo, "DOC_CLAIM")
                End If
            End If

            strPtn = "(^|\n)\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("SUMMARY", "DOC_SUMMARY") + "|.*?说\s*明\s*书\s*摘\s*要([ \u3000\t]+?.+)?)\s*?(\n|$)"
            mt = Regex.Match("" + strText, strPtn)
            If mt.Success Then
                clsPatStory_DocCommon_CW.InsertDelimiter("SUMMARY", "", mt.Groups("ITEM").Value, True, Nothing, strText, m_blnExistSummaryDoc, "DOC_SUMMARY")
            Else
                strPtn = "(^|[\n【])\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("SUMMARY") + ")\s*([\s】]|$)"
                mt = Regex.Match("" + strText, strPtn)
                If mt.Success Then
                    clsPatStory_DocCommon_CW.InsertDelimiter("SUMMARY", "", mt.Groups("ITEM").Value, True, Nothing, strText, blnFirstTokkyohyo, "DOC_SUMMARY")
                End If
            End If
            ' The summary-figure heading has no configured keyword; only the literal 摘要附图 form,
            ' spaced or not, is recognised.
            strPtn = "(^|\n)\s*(?<ITEM>摘\s*要\s*附\s*图|.*?摘\s*要\s*附\s*图([ \u3000\t]+?.+)?)\s*?(\n|$)"
            mt = Regex.Match("" + strText, strPtn)
            If mt.Success Then
                clsPatStory_DocCommon_CW.InsertDelimiter("SUMMARYFIG", "", mt.Groups("ITEM").Value, True, Nothing, strText, blnFirstTokkyohyo, "DOC_SUMMARYFIG")
            End If

            strPtn = "(^|\n)\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("FIGURE", "DOC_FIGURE") + "|.*?说\s*明\s*书\s*附\s*图([ \u3000\t]+?.+)?)\s*?(\n|$)"
            mt = Regex.Match("" + strText, strPtn)
            If mt.Success Then
                clsPatStory_DocCommon_CW.InsertDelimiter("FIGURE", "", mt.Groups("ITEM").Value, True, Nothing, strText, m_blnExistFigureDoc, "DOC_FIGURE")
            Else
                ' Fallback when no figure heading exists. It looks for the first 【图N…】 or 【第N图】
                ' heading followed, after tags or whitespace, by an img tag. A synthetic 【说明书附图】
                ' heading is inserted before that first occurrence only (Replace with count 1),
                ' and it is marked as the figure section.
                mt = Regex.Match("" + strText, "【(图\d+[^】]*|第\d+[^】图]*图)】(<[^>]*>|\s)*?<img", RegexOptions.IgnoreCase)
                If mt.Success Then
                    Dim str1 As String = mt.Value
                    Dim str2 As String = "【说明书附图】"
                    strText = Replace(strText, str1, str2 + vbLf + str1, 1, 1)
                    clsPatStory_DocCommon_CW.InsertDelimiter("FIGURE", "", str2, True, Nothing, strText, m_blnExistFigureDoc, "")
                End If
            End If

            Dim strSpecification As String = ""
            ' The optional title after the 说明书 heading may not contain 摘, 要, 附 or 图, so headings
            ' such as 说明书摘要 or 说明书附图 are not taken for the specification.
            strPtn = "(^|\n)\s*(?<ITEM>.*?说\s*明\s*书([ \u3000\t]+?[^摘要附图\n]+)?)\s*?(\n|$)"
            mt = Regex.Match("" + strText, strPtn)
            If mt.Success Then
                clsPatStory_DocCommon_CW.InsertDelimiter("SPECIFICATION", "", mt.Groups("ITEM").Value, True, Nothing, strText, m_blnExistSpecificationDoc, "DOC_SPECIFICATION")
            Else
                strPtn = "(^|[\n【])\s*(?<ITEM>" + clsPatStory_DocCommon_CW.GetKeyWordPattern("SPECIFICATION") + ")\s*([\s】]|$)"
                mt = Regex.Match("" + strText, strPtn)
                If mt.Success Then
                    clsPatStory_DocCommon_CW.InsertDelimiter("SPECIFICATION", "", mt.Groups("ITEM").Value, True, Nothing, strText, blnFirstTokkyohyo, "DOC_SPECIFICATION")
                End If
            End If

            blnFirst = True
            ' Each piece between delimiters is one section. A piece that does not start with the
            ' item-ID marker pattern, such as text before the first heading, is skipped.
            strDocText = Split(strText, "＃＃＠DOCITEMDELIMITER＠＆＆")

            For i = 0 To strDocText.Length - 1
                strText = strDocText(i)
                strPtn = "^(.+)＠＠＃ITEMIDDELIMITER＃％％.*?％％＆ITEMNODELIMITER＃＠＠"
                mt = Regex.Match("" + strText, strPtn)
                If mt.Success Then
                    Dim mtTitle As Match
                    Dim strTitleType As String
                    Dim strTitleText As String
                    Dim strItemID As String = mt.Groups(1).Value
                    strText = Regex.Replace("" + strText, strPtn, "")
                    ' Everything up to the title delimiter is the section's heading text. It is
                    ' removed from the body and later put back in front of it, followed by a line
                    ' feed, when not empty.
                    mtTitle = Regex.Match("" + strText, "^.*" + Regex.Escape("＆＆％DOCTITLEDELIMITER＆＃＃") + "\s*")
                    If mtTitle.Success Then
                        strTitleType = mtTitle.Value
                        strTitleText = Replace(strTitleType, "＆＆％DOCTITLEDELIMITER＆＃＃", "")
                        strText = Replace(strText, strTitleType, "")
                    Else
                        strTitleText = ""
                    End If

                    ' The claim section is passed a True flag to RemoveIntervalNewLine. Spaces,
                    ' full-width spaces and tabs in front of a 【 are then removed.
                    strText = clsPatStory_Common_CW_BL.RemoveIntervalNewLine(strText, strItemID = "DOC_CLAIM")
                    strText = Regex.Replace("" + strText, "[ \u3000\t]+【", "【")
                    strTitleText = TrimMultiLine(strTitleText)
                    If Not strTitleText = "" Then
                        strTitleText += vbLf
                    End If

                    ' A section that already has text ends the whole loop, so a second claim,
                    ' summary, figure or summary-figure section, and everything after it, is
                    ' dropped. Specification pieces are never treated as duplicates and reset
                    ' blnFirst. That flag goes to PatentDocID below.
                    Select Case strItemID
                        Case "DOC_APPLICATION"
                            blnExist = (Not m_strApplicationText = "")
                        Case "DOC_SPECIFICATION"
                            blnExist = False
                            blnFirst = True
                        Case "DOC_CLAIM"
                            blnExist = (Not m_strClaimText = "")
                        Case "DOC_SUMMARY"
                            blnExist = (Not m_strSummaryText = "")
                        Case "DOC_FIGURE"
                            blnExist = (Not m_strFigureText = "")
                        Case "DOC_SUMMARYFIG"
                            blnExist = (Not m_strSummaryFigText = "")
                        Case Else
                            blnExist = False
                    End Select
                    If blnExist Then
                        Exit For
                    End If
                    ' Looks up the section's document ID and builds the list of keywords that
                    ' belong to that document; for APPLICATION the TITLE keyword is added. It then
                    ' selects the remaining keywords through ConvSQLChar_WhereEqual(strDocID,
                    ' True) with that list excluded. If one of those keywords appears in this
                    ' section, a warning says the text after it may be ignored. An empty keyword
                    ' list would produce "NOT IN ()".
                    drFrmItem = m_dtDocItem.Select("ID " + ConvSQLChar_WhereEqual(strItemID))
                    If drFrmItem.Length > 0 Then
                        Dim strDocID As String = drFrmItem(0)("DOC_ID")
                        Dim strWhere As String = "DOC_ID " + ConvSQLChar_WhereEqual(strDocID)
                        If strDocID = "APPLICATION" Then
                            strWhere += " OR ID " + ConvSQLChar_WhereEqual("TITLE")
                        End If
                        drFrmItem = m_dtDocKeyword.Select(strWhere)
                        Dim strExcept As String = " NOT IN ("
                        For k = 0 To drFrmItem.Length - 1
                            If k > 0 Then
                                strExcept += ","
                            End If
                            strExcept += ConvSQLChar("" & drFrmItem(k)("KEYWORD"))
                        Next
                        strExcept += ")"
                        drFrmItem = m_dtDocKeyword.Select("DOC_ID " + ConvSQLChar_WhereEqual(strDocID, True) + " AND KEYWORD" + strExcept)

                        strPtn = "(" + clsPatStory_DocCommon_CW.GetKeyWordPattern(drFrmItem) + ")"
                        mt = Regex.Match("" + strText, strPtn)
                        If mt.Success AndAlso Not m_dtc Is Nothing Then
                            m_dtc.AddWarn(strDocID, "", mt.Value, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, GetStringFormat("因为{0}是其他文件的项目，该项目以后的文章可以忽略。", {mt.Value}))
                        End If

                        strItemText = strTitleText + strText
                        ' Everything up to and including the dummy item is cut off, for example
                        ' "abc【ＤＵＭＭＹ】def" becomes "def".
                        j = InStr(strItemText, DUMMY_APP_ITEM)
                        If j > 0 Then
                            strItemText = Mid(strItemText, j + Len(DUMMY_APP_ITEM))
                        End If
                        Select Case strItemID
                            Case "DOC_APPLICATION"
                                m_strApplicationText = strItemText
                            Case "DOC_SPECIFICATION"
                                ' Each new specification piece is put in front of the text
                                ' gathered so far. Pieces S1 and then S2 end up as "S2" + LF +
                                ' "S1".
                                If Not m_strSpecificationText = "" Then
                                    m_strSpecificationText = vbLf + m_strSpecificationText
                                End If
                                m_strSpecificationText = strItemText + m_strSpecificationText
                                ' Only images whose tags appear in this section are added to the
                                ' table-etc list, with this document key.
                                SaveTableEtcImage("SPECIFICATION", strText)
                            Case "DOC_CLAIM"
                                m_strClaimText = strItemText
                                SaveTableEtcImage("CLAIM", strText)
                            Case "DOC_SUMMARY"
                                m_strSummaryText = strItemText
                                SaveTableEtcImage("SUMMARY", strText)
                            Case "DOC_FIGURE"
                                m_strFigureText = strItemText
                                ' The text-only figure check runs only when requested and when no
                                ' figure images were found. The heading is removed from the start
                                ' of the text first. Its result is kept only when the check finds
                                ' a figure.
                                If m_blnCheckFigImgID AndAlso Not m_lstDocImg.Exists(Function(x) x.ImageType = PSDocImage.IMAGE_TYPE.Figure) Then
                                    Dim strFigText As String = Regex.Replace("" + strItemText, "^\s*" + Regex.Escape(strTitleText), "")
                                    Dim fdc As New clsPatStory_DocCommon_CW.FigureDocCheckForN(strFigText, m_blnReqImages)
                                    If fdc.ExistFigure Then
                                        m_fdc = fdc
                                    End If
                                End If
                            Case "DOC_SUMMARYFIG"
                                m_strSummaryFigText = strItemText
                        End Select
                        ' Image tags are removed before CheckAvailableItems looks at the items.
                        ' The stripped text is also what goes into lstItemText.
                        strText = Regex.Replace("" + strText, "<img[^>]*>", "", RegexOptions.IgnoreCase)
                        If strDocID <> "FIGURE" Then
                            clsPatStory_DocCommon_CW.CheckAvailableItems(strDocID, strItemID, Nothing, strText)
                        End If
                    End If
                    lstItemText.Add(New KeyValuePair(Of String, String)(strItemID, strText))
                End If
            Next

            If Not strTitle = "" Then
                ' The document number comes from the title found earlier. blnFirst holds whatever
                ' the last section processed left in it.
                Dim pbin As New clsPatStory_Common_CW_BL.PatentDocID(strTitle, blnFirst, False)
                m_strDocumentNo = pbin.DocumentNo
            End If

            Dim lstImgPage As List(Of PSDocImage)
            ' Figure images are turned into figure entries only after all sections were read,
            ' whatever section their tags were in.
            lstImgPage = m_lstDocImg.FindAll(Function(x) x.ImageType = PSDocImage.IMAGE_TYPE.Figure)
            For Each psi In lstImgPage
                SaveFigureTempImage(psi)
            Next

            If m_strSpecificationText = "" AndAlso Not strSpecification = "" Then
                m_strSpecificationText = strSpecification
            End If

        End If
        ' The comment and textbox flags are set by GetDataFromHtml while it strips those parts, so
        ' these warnings only appear for HTML or Word input.
        If Not m_dtc Is Nothing Then
            If m_blnExistWordComment Then
                m_dtc.AddWarn("", "", "（在文档中）", clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, "在读取文档中存在Word的批注。" + vbCrLf + "(在读时时删除了批注。)")
            End If
            If m_blnExistWordTextBox Then
                m_dtc.AddWarn("", "", "（在文档中）", clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, "在读取文档中存在包含文本的Word图形。" + vbCrLf + "（文本信息在读取时被删除。）")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the Ghostscript subkeys under HKEY_LOCAL_MACHINE. For each version that has a
    ''' GS_DLL value, the DLL path is kept as the "kanji" candidate when GS_LIB contains "kanji"
    ''' (case-insensitive), and as the plain candidate otherwise; a later subkey overwrites an
    ''' earlier one of the same kind. The kanji candidate is preferred. The executable must exist
    ''' beside the chosen DLL, otherwise the path stays empty. Either way the search is marked done.
    ''' </summary>
    Private Sub ConfirmAvailablePDFPageToImg()
        Dim regGS, regLib As RegistryKey
        Dim strDllPath, strGSPath, strLib, strGSDLLPath, strExePath As String

        strGSDLLPath = ""
        strGSPath = ""
        strExePath = ""
        regGS = Registry.LocalMachine.OpenSubKey(GS_REG_PATH_BASE)
        If Not regGS Is Nothing Then
            For Each strVer In regGS.GetSubKeyNames()
                regLib = regGS.OpenSubKey(strVer)
                strDllPath = "" + DirectCast(regLib.GetValue(GS_DLL_KEY), String)
                If Not strDllPath = "" Then
                    strLib = "" + DirectCast(regLib.GetValue(GS_LIB_KEY), String)
                    If Regex.IsMatch("" + strLib, "kanji", RegexOptions.IgnoreCase) Then
                        strGSDLLPath = strDllPath
                    Else
                        strGSPath = strDllPath
                    End If
                End If
                regLib.Close()
            Next
            If Not strGSDLLPath = "" Then
                strDllPath = strGSDLLPath
            Else
                strDllPath = strGSPath
            End If
            If Not strDllPath = "" Then
                strExePath = Path.Combine(Path.GetDirectoryName(strDllPath), GS_EXE_FILE_NAME)
                If Not File.Exists(strExePath) Then
                    strExePath = ""
                End If
            End If
            regGS.Close()
        End If
        m_strGSExePath = strExePath
        m_blnConfirmedAvailablePDFPageToImg = True
    End Sub

    ''' <summary>
    ''' Reads the whole file as UTF-8 and turns bare angle brackets into full-width ones, keeping
    ''' sup, sub, img and u tags. Any exception, including one thrown later inside GetDataFromText,
    ''' becomes a FileNotAvailableException naming the file, and the original message is lost.
    ''' </summary>
    Private Sub GetDataFromTextFile(strFile As String)
        Dim strText As String

        Try
            Using sr As New StreamReader(strFile, Encoding.GetEncoding("UTF-8"))
                strText = sr.ReadToEnd()
            End Using
            strText = ConvNarrowGtLtCharToWide(strText)
            GetDataFromText(strText)
        Catch ex As Exception
            Throw New FileNotAvailableException(GetStringFormat("文件格式不正确。" + vbCrLf + "（{0}）", {strFile}))
        End Try
    End Sub

    ''' <summary>
    ''' The temp folder lives until HTML parsing has finished, because the exported HTML, its image
    ''' folder and the OLE images sit in it. Passing the folder to GetDataFromHtml stops that method
    ''' from disposing it. With a wait window, the conversion runs on a background thread, but this
    ''' thread blocks in Join, so the window and the owner are repainted only before and after.
    ''' Conversion errors come back through m_exConvert because a worker thread cannot throw to the
    ''' caller.
    ''' </summary>
    Private Sub GetDataFromDocFile(strFile As String)
        Dim thConv As New Thread(AddressOf ConvDocToHTML)
        Dim strTmpPath As String
        Try
            Using objTempFolder As New clsUtil_CW.TempFolder
                strTmpPath = objTempFolder.GetTempFolder
                m_exConvert = Nothing
                m_strDocFile = strFile
                m_strHtmlFile = Path.Combine(strTmpPath, "cvt1.htm")
                m_strWorkPath = strTmpPath
                If m_blnShowWaitMsg Then
                    m_frmWait = New frmWait_CW(m_frmOwner)
                    m_frmWait.ShowMsg("转换文档文件．．．")
                    thConv.IsBackground = True
                    thConv.Start()
                    m_frmWait.Update()
                    If Not IsFormClosed(m_frmOwner) Then
                        m_frmOwner.Update()
                    End If
                    thConv.Join()
                    m_frmWait.Update()
                    If Not IsFormClosed(m_frmOwner) Then
                        m_frmOwner.Update()
                    End If
                Else
                    ConvDocToHTML()
                End If
                If Not m_exConvert Is Nothing Then
                    Throw New FileNotAvailableException(m_exConvert.Message.ToString)
                End If
                GetDataFromHtml(m_strHtmlFile, objTempFolder)
            End Using
        Finally
            If Not IsFormClosed(m_frmWait) Then
                m_frmWait.Close()
            End If
            m_frmWait = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads the HTML into the browser to learn its encoding, then cleans the raw body with regular
    ''' expressions and writes it back into the DOM. It removes Word comments and textboxes through
    ''' the DOM and rewrites image sources. It serialises the body to UTF-8, strips more markup,
    ''' protects formatting tags with braces, and loads the result again so the browser yields plain
    ''' text. Images are collected from that second load before the text goes to GetDataFromText.
    ''' </summary>
    Private Sub GetDataFromHtml(strFile As String, Optional objTempPath As clsUtil_CW.TempFolder = Nothing)
        Dim strBody As String
        Dim strBodyText As String = ""
        Dim strSup As String = ""
        Dim strSub As String = ""
        Dim doc As HtmlDocument
        Dim sngInfo As Decimal
        Dim aryImg As List(Of String) = New List(Of String)
        Dim mtchItems As MatchCollection
        Dim mtchItem As Match
        Dim blnFreeTempPath As Boolean = False
        Dim tmpPathBody As String
        Dim str2ndConv As String
        Try
            m_blnTimeOut = False
            ' A wait window opened by GetDataFromDocFile is reused; one is created here only for
            ' direct HTML input.
            If m_blnShowWaitMsg AndAlso m_frmWait Is Nothing Then
                m_frmWait = New frmWait_CW(m_frmOwner)
                m_frmWait.ShowMsg("转换文档文件．．．")
                m_frmWait.Update()
                If Not IsFormClosed(m_frmOwner) Then
                    m_frmOwner.Update()
                End If
            End If
            ' The temp folder is disposed in Finally only when this method created it.
            If objTempPath Is Nothing Then
                blnFreeTempPath = True
                objTempPath = New clsUtil_CW.TempFolder
                tmpPathBody = objTempPath.GetTempFolder
            Else
                tmpPathBody = objTempPath.CurrentPath
            End If
            str2ndConv = Path.Combine(tmpPathBody, "cvt2.htm")
            tim.Interval = HTML_LOAD_TIMEOUT_SEC * 1000
            tim.Start()
            ' Navigating to about:blank first and waiting for it, then to the file, gives each
            ' load its own 60-second limit. Application.DoEvents pumps messages so the browser can
            ' load and the timer can tick; without it, ReadyState would never change and the
            ' timeout could not fire.
            wb.Navigate("about:blank")
            While wb.ReadyState <> WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut Then
                    WriteLog("clsDocText.GetDataFromHtml", ERR_LEVEL.ERR, "使用超时。" + vbTab + "about:blank" + vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            End While
            tim.Stop()
            tim.Interval = HTML_LOAD_TIMEOUT_SEC * 1000
            tim.Start()
            wb.Navigate(strFile)
            While wb.ReadyState <> WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut Then
                    WriteLog("clsDocText.GetDataFromHtml", ERR_LEVEL.ERR, "使用超时。" + vbTab + strFile + vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            End While
            tim.Stop()
            doc = wb.Document
            ' The raw file is read again with the encoding the browser detected, because the
            ' regular-expression cleanup below needs the source markup.
            Using sr As StreamReader = New StreamReader(strFile, Encoding.GetEncoding(doc.Encoding))
                strBody = sr.ReadToEnd()
            End Using
            ' Without a body tag, an empty text is parsed, so every result ends up empty.
            If Not Regex.IsMatch("" + strBody, "<body[^>]*>", RegexOptions.IgnoreCase) Then
                GetDataFromText("")
                Return
            End If

            ' Keeps only the body content, removes conditional-comment brackets, and turns VML
            ' textboxes into divs with a value attribute, so the DOM pass below can find them.
            strBody = Regex.Replace("" + strBody, "^[\s\S]*?<body[^>]*>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "</body[^>]*>[\s\S]*$", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<!\[[^\]]+\]>", "")
            strBody = Regex.Replace("" + strBody, "<v:textbox(\s+[^>]*)?>", "<div value=""v:textbox"">")
            strBody = Replace(strBody, "</v:textbox>", "</div>")
            Dim strUseBody As String
            Dim strOfficeElm, strHtmlElm As String
            strUseBody = strBody
            ' Word writes an image twice: a commented VML v:imagedata element and a fallback img
            ' tag. When the VML attributes name a png, jpg, jpeg, bmp or gif file, the whole pair
            ' becomes "<img " plus those attributes; otherwise the fallback img tag is kept.
            Dim mtchImages As MatchCollection = Regex.Matches("" + strUseBody, "<!--[^>]*>\s*(<[^>]*>\s*)*?<v:imagedata(?<OFFICE_ELM>[^>]+>)\s*(<[^>]*>\s*)+(?<HTML_ELM><img[^>]*>)", RegexOptions.IgnoreCase)
            For Each mt1 As Match In mtchImages
                Dim strInfo As String = "" + mt1.Value
                strOfficeElm = "" + mt1.Groups("OFFICE_ELM").Value
                strHtmlElm = "" + mt1.Groups("HTML_ELM").Value
                If Regex.IsMatch("" + strOfficeElm, "\.(png|jpg|jpeg|bmp|gif)[""\s>]", RegexOptions.IgnoreCase) Then
                    strBody = Replace(strBody, strInfo, "<img " + strOfficeElm)
                Else
                    strBody = Replace(strBody, strInfo, strHtmlElm)
                End If
            Next

            ' Writing the body back lets the cleanup below use the DOM element API instead of
            ' regular expressions.
            doc.Body.InnerHtml = strBody

            Dim rootElement As HtmlElement = doc.Body
            Dim strWordComment As String
            ' The class attribute is read through the name "classname". Comment text (div
            ' msocomtxt) and comment references (span MsoCommentReference) are emptied and
            ' recorded for a warning; comment anchors are emptied without a warning.
            For Each element As HtmlElement In rootElement.GetElementsByTagName("div")
                strWordComment = element.GetAttribute("classname")
                If strWordComment = "msocomtxt" Then
                    m_blnExistWordComment = True
                    element.InnerHtml = ""
                End If
            Next
            For Each element As HtmlElement In rootElement.GetElementsByTagName("span")
                strWordComment = element.GetAttribute("classname")
                If strWordComment = "MsoCommentReference" Then
                    m_blnExistWordComment = True
                    element.InnerHtml = ""
                End If
            Next
            For Each element As HtmlElement In rootElement.GetElementsByTagName("a")
                strWordComment = element.GetAttribute("classname")
                If strWordComment = "msocomanchor" Then
                    element.InnerHtml = ""
                End If
            Next
            Dim strValue As String
            ' Matches the divs created from v:textbox above; their text is removed and recorded
            ' for a warning.
            For Each element As HtmlElement In rootElement.GetElementsByTagName("div")
                strValue = "" + element.GetAttribute("value")
                If strValue = "v:textbox" Then
                    m_blnExistWordTextBox = True
                    element.InnerHtml = ""
                End If
            Next

            ' Image sources are file URIs; they are replaced by local paths so that File.Exists
            ' and Bitmap can use them.
            For Each element As HtmlElement In doc.GetElementsByTagName("IMG")
                Dim uriImg As Uri
                uriImg = New Uri(element.GetAttribute("src"))
                element.SetAttribute("src", uriImg.LocalPath)
            Next

            strFile = Path.Combine(tmpPathBody, "work.htm")

            ' The body is saved as a UTF-8 page with a charset meta tag and read back as one
            ' string, so the following steps work on the browser's serialised markup.
            strBody = "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=UTF-8""></head>" + doc.Body.OuterHtml + "</html>"
            Dim utf8 As Encoding = Encoding.UTF8
            Using sw1 As New StreamWriter(strFile, False, utf8)
                sw1.Write(strBody)
            End Using
            Dim strInfo2 As String
            Using sr As New StreamReader(strFile, utf8)
                strInfo2 = sr.ReadToEnd()
            End Using
            strInfo2 = Regex.Replace("" + strInfo2, "alt=""[^""]*""", "", RegexOptions.IgnoreCase)
            ' Removes HTML comments, other "<!" declarations, anchors and the title.
            ' Struck-through and deleted text (s, strike, del) is removed with its content, so
            ' deleted wording never reaches the sections.
            strBody = Regex.Replace("" + strInfo2, "<!\-\-[\s\S]*?\-\->", "")
            strBody = Regex.Replace("" + strBody, "<![\s\S]*?>", "")
            strBody = Regex.Replace("" + strBody, "</?A[^>]*>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<title>[\s\S]*?</title>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<s(\s+[^>]*)?>[\s\S]*?</s>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<strike(\s+[^>]*)?>[\s\S]*?</strike>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<del(\s+[^>]*)?>[\s\S]*?</del>", "", RegexOptions.IgnoreCase)
            ' Tags inside a 【…】 heading would break keyword matching, so they are stripped there:
            ' "【权<b>利</b>】" becomes "【权利】".
            mtchItems = Regex.Matches("" + strBody, "【[^】]*<[^>]*>[^】]*】")
            For Each mtchItem In mtchItems
                Dim strItemTag As String = "" + mtchItem.Value
                strBody = Replace(strBody, strItemTag, Regex.Replace("" + strItemTag, "<[^>]*>", "", RegexOptions.IgnoreCase))
            Next

            strUseBody = strBody
            ' Word writes raised or lowered text as spans with mso-text-raise. A positive value
            ' wraps the content in sup, a negative one in sub, and zero keeps only the content;
            ' "-3.0pt" gives "<sub>…</sub>". Values that do not parse leave the span alone.
            Dim mtchSup As List(Of Match) = (From m As Match In Regex.Matches("" + strUseBody, "<SPAN[^>]*?mso\-text\-raise\s*\:\s*([\-\d\.]+)[^>]*>([\s\S]+?)</SPAN>", RegexOptions.IgnoreCase) Select m).ToList

            For Each m As Match In mtchSup
                Dim strInfo As String = m.Groups(1).Value
                If Decimal.TryParse(strInfo, sngInfo) Then
                    strSup = ""
                    strSub = ""
                    If sngInfo > 0 Then
                        strSup = "<sup>"
                        strSub = "</sup>"
                    ElseIf sngInfo < 0 Then
                        strSup = "<sub>"
                        strSub = "</sub>"
                    End If
                    strBody = Replace(strBody, "" + m.Value, "" + strSup + "" + m.Groups(2).Value + "" + strSub)
                End If
            Next
            ' Sub, sup, hr, u and center tags become brace forms, for example "<sup>" becomes
            ' "{sup}", so they survive InnerText and can be restored afterwards.
            strBody = Regex.Replace("" + strBody, "<((/?(su[bp]|hr|u|center))(\s+[^>]*)?)>", "{$2}", RegexOptions.IgnoreCase)

            ' Each OLE marker written by ConvDocToHTML becomes an img tag for images/oleN.png. The
            ' pattern allows tags and spaces that Word put around the marker number.
            If m_blnExistOLE Then
                strBody = Regex.Replace("" + strBody, GetStringFormat(OLE_MARK_FMT, {"(\s*<[^>]+>)*\s*([0-9]+)(\s*<[^>]+>)*\s*"}), OLE_IMG_SRC_PTN)
            End If
            Using sw As New StreamWriter(str2ndConv, False, utf8)
                sw.Write(strBody)
            End Using
            ' This second load has no timeout.
            wb.Navigate(str2ndConv)
            While wb.ReadyState <> WebBrowserReadyState.Complete
                Application.DoEvents()
            End While
            doc = wb.Document
            ' GetImageList edits the loaded DOM, adding marker-wrapped image tags that survive the
            ' InnerText read below.
            If m_blnReqImages Then
                GetImageList(doc)
            End If

            If doc.GetElementsByTagName("HTML").Count > 0 Then
                strBodyText = doc.GetElementsByTagName("HTML")(0).InnerText
            End If
            ' Restores the brace forms as real tags. The case-insensitive Replace calls after it
            ' rewrite "<SUB>" and similar as lowercase, so later regular expressions can match one
            ' spelling.
            strBodyText = Regex.Replace("" + strBodyText, "\{(/?(su[bp]|hr|u|center))\}", "<$1>", RegexOptions.IgnoreCase)
            strBodyText = Replace(strBodyText, "<sub>", "<sub>", Compare:=vbTextCompare)
            strBodyText = Replace(strBodyText, "</sub>", "</sub>", Compare:=vbTextCompare)
            strBodyText = Replace(strBodyText, "<sup>", "<sup>", Compare:=vbTextCompare)
            strBodyText = Replace(strBodyText, "</sup>", "</sup>", Compare:=vbTextCompare)
            ' Empty sub and sup pairs, including ones holding only full-width spaces, are dropped.
            strBodyText = Regex.Replace("" + strBodyText, "<sub>(\s|\u3000)*</sub>", "", RegexOptions.IgnoreCase)
            strBodyText = Regex.Replace("" + strBodyText, "<sup>(\s|\u3000)*</sup>", "", RegexOptions.IgnoreCase)
            ' The markers turn back into brackets, so the image tags GetImageList appended reach
            ' GetDataFromText as real tags.
            strBodyText = Replace(strBodyText, DOC_IMAGE_START, "<")
            strBodyText = Replace(strBodyText, DOC_IMAGE_END, ">")

            GetDataFromText(strBodyText)
        Catch exIO As IOException
            Throw New FileNotAvailableException(exIO.Message)
        Finally
            If blnFreeTempPath AndAlso Not objTempPath Is Nothing Then
                objTempPath.Dispose()
            End If
            If Not IsFormClosed(m_frmWait) Then
                m_frmWait.Close()
            End If
            m_frmWait = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads the XML into the browser, with the same two timed navigations as GetDataFromHtml. It
    ''' collects TIFF image links while the DOM is live, then flattens the rendered OuterHtml with
    ''' regular expressions instead of a second load. The resulting text goes to GetDataFromText.
    ''' </summary>
    Private Sub GetDataFromXml(strFile As String)
        Dim strBody As String, strInfo As String = ""
        Dim doc As HtmlDocument
        Dim aryImg As List(Of String) = New List(Of String)
        Dim mtchItems As MatchCollection
        Dim mtchItem As Match
        Try
            m_blnTimeOut = False
            If m_blnShowWaitMsg AndAlso m_frmWait Is Nothing Then
                m_frmWait = New frmWait_CW(m_frmOwner)
                m_frmWait.ShowMsg("转换文档文件．．．")
                m_frmWait.Update()
                If Not IsFormClosed(m_frmOwner) Then
                    m_frmOwner.Update()
                End If
            End If

            tim.Interval = HTML_LOAD_TIMEOUT_SEC * 1000
            tim.Start()
            wb.Navigate("about:blank")
            While wb.ReadyState <> WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut Then
                    WriteLog("clsDocText.GetDataFromXml", ERR_LEVEL.ERR, "使用超时。" + vbTab + "about:blank" + vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            End While
            tim.Stop()
            tim.Interval = HTML_LOAD_TIMEOUT_SEC * 1000
            tim.Start()
            wb.Navigate(strFile)
            While wb.ReadyState <> WebBrowserReadyState.Complete
                Application.DoEvents()
                If m_blnTimeOut Then
                    WriteLog("clsDocText.GetDataFromXml", ERR_LEVEL.ERR, "使用超时。" + vbTab + strFile + vbTab & wb.ReadyState)
                    Throw New FileNotAvailableException("使用超时。")
                End If
            End While
            tim.Stop()
            doc = wb.Document
            strBody = ""
            If doc.GetElementsByTagName("HTML").Count > 0 Then
                ' Images are collected before OuterHtml is read, because GetImageListOnXML
                ' replaces link anchors with marker-wrapped image tags that must be in the
                ' captured markup.
                GetImageListOnXML(doc)
                strBody = doc.GetElementsByTagName("HTML")(0).OuterHtml
            End If
            If Not Regex.IsMatch("" + strBody, "<body[^>]*>", RegexOptions.IgnoreCase) Then
                GetDataFromText("")
                Return
            End If

            strBody = Regex.Replace("" + strBody, "^[\s\S]*?<body(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "</body(\s+[^>]*)?>[\s\S]*$", "", RegexOptions.IgnoreCase)
            ' A line feed after every closing div keeps block boundaries as line breaks once all
            ' tags are stripped.
            strBody = Regex.Replace("" + strBody, "(</div(\s+[^>]*)?>)\s*", "$1" + vbLf, RegexOptions.IgnoreCase)
            ' When a div with a 【图…】 heading is followed directly by an image marker, a 【附图】
            ' heading is put in front of the first such div, so the figure heading patterns in
            ' GetDataFromText can find the figures.
            Dim strPtnImgSect As String = "<div(\s+[^>]*)?>\s*【图[^】]+】\s*(</?div(\s+[^>]*)?>\s*)*" + Regex.Escape(DOC_IMAGE_START)
            Dim mtchImgSect As Match = Regex.Match("" + strBody, strPtnImgSect, RegexOptions.IgnoreCase)
            If mtchImgSect.Success Then
                Dim strHeadInfo As String = mtchImgSect.Value
                strBody = Replace(strBody, strHeadInfo, "【附图】" + strHeadInfo)
            End If
            strBody = Regex.Replace("" + strBody, "alt=""[^""]*""", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<!\-\-[\s\S]*?\-\->", "")
            strBody = Regex.Replace("" + strBody, "alt=""[^""]*""", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<!\-\-[\s\S]*?\-\->", "")
            strBody = Regex.Replace("" + strBody, "<![\s\S]*?>", "")
            strBody = Regex.Replace("" + strBody, "</?A[^>]*>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<title>[\s\S]*?</title>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<s(\s+[^>]*)?>[\s\S]*?</s>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<strike(\s+[^>]*)?>[\s\S]*?</strike>", "", RegexOptions.IgnoreCase)
            strBody = Regex.Replace("" + strBody, "<del(\s+[^>]*)?>[\s\S]*?</del>", "", RegexOptions.IgnoreCase)
            mtchItems = Regex.Matches("" + strBody, "【[^】]*<[^>]*>[^】]*】")
            For Each mtchItem In mtchItems
                Dim strScriptTag As String = "" + mtchItem.Value
                strBody = Replace(strBody, strScriptTag, Regex.Replace("" + strScriptTag, "<[^>]*>", "", RegexOptions.IgnoreCase))
            Next

            strBody = Regex.Replace("" + strBody, "<((/?(su[bp]|hr|u|center))(\s+[^>]*)?)>", "{$2}", RegexOptions.IgnoreCase)

            strInfo = strBody
            ' Line breaks become CR-LF and every remaining tag is removed. The brace forms and
            ' image markers are turned back into tags only after that strip, so they survive it.
            strInfo = Regex.Replace("" + strInfo, "<br(\s*[^>]*)?/?>", vbCrLf, RegexOptions.IgnoreCase)
            strInfo = Regex.Replace("" + strInfo, "<[^>]+>", "")
            strInfo = Regex.Replace("" + strInfo, "\{(/?(su[bp]|hr|u|center))\}", "<$1>", RegexOptions.IgnoreCase)
            strInfo = Replace(strInfo, "<sub>", "<sub>", Compare:=vbTextCompare)
            strInfo = Replace(strInfo, "</sub>", "</sub>", Compare:=vbTextCompare)
            strInfo = Replace(strInfo, "<sup>", "<sup>", Compare:=vbTextCompare)
            strInfo = Replace(strInfo, "</sup>", "</sup>", Compare:=vbTextCompare)
            strInfo = Regex.Replace("" + strInfo, "<sub>(\s|\u3000)*</sub>", "", RegexOptions.IgnoreCase)
            strInfo = Regex.Replace("" + strInfo, "<sup>(\s|\u3000)*</sup>", "", RegexOptions.IgnoreCase)
            strInfo = Replace(strInfo, DOC_IMAGE_START, "<")
            strInfo = Replace(strInfo, DOC_IMAGE_END, ">")
            ' Each run of CR and LF characters becomes one LF, which also collapses blank lines.
            strInfo = Regex.Replace("" + strInfo, "[\r\n]+", vbLf)
            GetDataFromText(strInfo)
            Return
        Finally
            If Not IsFormClosed(m_frmWait) Then
                m_frmWait.Close()
            End If
            m_frmWait = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes u tags, with or without attributes, in any letter case, when blnRemoveUnderLine is
    ''' True; otherwise the text is returned as stored.
    ''' </summary>
    Private Overloads Function GetDocText(strText As String, Optional blnRemoveUnderLine As Boolean = True) As String
        If blnRemoveUnderLine Then
            strText = Regex.Replace("" + strText, "</?u(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
        End If
        Return strText
    End Function

    ''' <summary>
    ''' Finds the img tag whose id attribute equals intID and returns that tag through strImgTag. It
    ''' reads the rectangle from the tag's value attribute as "x,y,width,height", for example
    ''' value="10,20,100,50". RectangleF.Empty is returned when there is no such tag, no value
    ''' attribute, not exactly four parts, or a part that does not parse.
    ''' </summary>
    Private Function GetPdfImageRect(intID As Integer, strHtml As String, ByRef strImgTag As String) As RectangleF
        Dim mtch As Match

        strImgTag = ""
        Dim strImgInfo As String
        mtch = Regex.Match("" + strHtml, "<img\s+([^>]*?id=""" + intID.ToString + """[^>]*)>", RegexOptions.IgnoreCase)
        If Not mtch.Success Then
            Return RectangleF.Empty
        End If
        strImgTag = mtch.Value
        strImgInfo = mtch.Groups(1).Value
        mtch = Regex.Match("" + strImgInfo, "value=""([^""]+)""", RegexOptions.IgnoreCase)
        If Not mtch.Success Then
            Return RectangleF.Empty
        End If
        Dim strRect As String = mtch.Groups(1).Value
        Dim strRects As String() = Split(strRect, ",")
        If Not strRects.Length = 4 Then
            Return RectangleF.Empty
        End If
        Dim sngX, sngY, sngWidth, sngHeight As Single
        If Single.TryParse(strRects(0), sngX) AndAlso Single.TryParse(strRects(1), sngY) AndAlso Single.TryParse(strRects(2), sngWidth) AndAlso Single.TryParse(strRects(3), sngHeight) Then
            Return New RectangleF(sngX, sngY, sngWidth, sngHeight)
        End If

        Return RectangleF.Empty
    End Function

    ''' <summary>
    ''' Same parsing as GetPdfImageRect, done for every img tag with an id. Tags whose id is not an
    ''' integer, or whose value is malformed, are skipped. The first tag for an id wins.
    ''' </summary>
    Private Function GetPdfImageRectDic(strHtml As String) As Dictionary(Of Integer, PDF_IMAGE_INFO)
        Dim dicImgInfo = New Dictionary(Of Integer, PDF_IMAGE_INFO)
        Dim mtchImages As MatchCollection = Regex.Matches("" + strHtml, "<img\s+([^>]*?id=""([^""]+)""[^>]*)>", RegexOptions.IgnoreCase)
        For Each mtchImg As Match In mtchImages
            Dim strImgTag = mtchImg.Value
            Dim strImgInfo = "" + mtchImg.Groups(1).Value
            Dim mtchInfo As Match = Regex.Match("" + strImgInfo, "value=""([^""]+)""", RegexOptions.IgnoreCase)
            If Not mtchInfo.Success Then
                Continue For
            End If
            Dim strRect As String = mtchInfo.Groups(1).Value
            Dim strRects As String() = Split(strRect, ",")
            If Not strRects.Length = 4 Then
                Continue For
            End If
            Dim sngX, sngY, sngWidth, sngHeight As Single
            Dim strID As String = mtchImg.Groups(2).Value
            Dim intID As Integer
            If Single.TryParse(strRects(0), sngX) AndAlso Single.TryParse(strRects(1), sngY) AndAlso _
                Single.TryParse(strRects(2), sngWidth) AndAlso Single.TryParse(strRects(3), sngHeight) AndAlso _
                Integer.TryParse(strID, intID) AndAlso Not dicImgInfo.ContainsKey(intID) Then
                Dim rc = New RectangleF(sngX, sngY, sngWidth, sngHeight)
                dicImgInfo.Add(intID, New PDF_IMAGE_INFO(strImgTag, rc))
            End If
        Next
        Return dicImgInfo
    End Function

    ''' <summary>
    ''' Two passes over the img elements. The first resolves each source to an existing local file
    ''' and stores the path in the element's value attribute. The second finds the caption that
    ''' follows each image in the flattened text, builds a PSDocImage named img_NNNN, and appends a
    ''' marker-wrapped IMG tag for it after the element.
    ''' </summary>
    Private Sub GetImageList(doc As HtmlDocument)
        Dim mt, mt2 As Match
        Dim blnMatched As Boolean
        Dim strImageTag As String = "<IMG src=""##SOURCE##"" border=""0"">"
        Dim intIdx As Integer = 0
        Dim no As Integer = -1
        Dim lst As List(Of IMAGE_INFO)
        Dim typ As PSDocImage.IMAGE_TYPE

        strImageTag = Replace(strImageTag, "<", DOC_IMAGE_START)
        strImageTag = Replace(strImageTag, ">", DOC_IMAGE_END)

        Dim lstElm As HtmlElementCollection = doc.GetElementsByTagName("IMG")
        Dim strFigNo As String
        For Each element As HtmlElement In lstElm
            Dim uriImg As Uri = New Uri(element.GetAttribute("src"))
            Dim strImgFile As String = uriImg.LocalPath
            ' Word's HTML export may point images at a folder next to the temp HTML file. When the
            ' file is missing, the path is moved from the HTML folder to the Word file's folder:
            ' both folders climb one parent at a time until the HTML folder is a prefix of the
            ' image path. Example: image C:\t\cvt1.files\a.png, HTML folder C:\t\x, Word folder
            ' D:\d\s. After one step C:\t matches, giving D:\d\cvt1.files\a.png. Running out of
            ' parents throws, and the path becomes empty.
            If m_blnReqImages AndAlso Not File.Exists(strImgFile) Then
                If Not m_strDocFile = "" AndAlso Not m_strHtmlFile = "" Then
                    Try

                        Dim strWordImgDir As String = Path.GetDirectoryName(m_strDocFile)
                        Dim strImgDir As String = Path.GetDirectoryName(m_strHtmlFile)

                        Dim strPtnSep As String
                        Do
                            strPtnSep = "^" + Regex.Escape(strImgDir)
                            If Regex.IsMatch("" + strImgFile, strPtnSep) Then
                                strImgFile = Regex.Replace("" + strImgFile, strPtnSep, strWordImgDir)
                                Exit Do
                            End If
                            strWordImgDir = Directory.GetParent(strWordImgDir).FullName
                            strImgDir = Directory.GetParent(strImgDir).FullName
                        Loop
                    Catch ex As Exception
                        strImgFile = ""
                    End Try
                Else
                    strImgFile = ""
                End If
            End If
            element.SetAttribute("value", strImgFile)

        Next
        Dim strBodyInfo As String
        Dim psi As PSDocImage

        ' Flattens the body to text while keeping img tags, wrapped in the same marker strings as
        ' DOC_IMAGE_START and DOC_IMAGE_END, so the caption search below can see each image next
        ' to its caption.
        strBodyInfo = doc.Body.InnerHtml
        strBodyInfo = Regex.Replace("" + strBodyInfo, "<(img[^>]*)>", "＠＠＃＃IMAGESTART＃＃＠＠$1＆＆％％IMAGEEND％％＆＆", RegexOptions.IgnoreCase)
        strBodyInfo = Regex.Replace("" + strBodyInfo, "<SCRIPT[\s\S]*?</SCRIPT>", "", RegexOptions.IgnoreCase)
        strBodyInfo = Regex.Replace("" + strBodyInfo, "<[^>]*>", "", RegexOptions.IgnoreCase)
        strBodyInfo = Replace(strBodyInfo, DOC_IMAGE_START, "<")
        strBodyInfo = Replace(strBodyInfo, DOC_IMAGE_END, ">")

        lst = New List(Of IMAGE_INFO)
        lstElm = doc.GetElementsByTagName("IMG")
        For Each element As HtmlElement In lstElm
            intIdx += 1
            Dim strInfo As String
            Dim strFilePtn As String
            Dim strFile As String
            Dim mtches As MatchCollection

            strInfo = element.GetAttribute("value")
            ' Matches this image's tag followed by a caption: 图 gives a figure, 表 a table, 化 a
            ' chemical formula, 数 or 公式 math, then a number in digits or Chinese numerals with an
            ' optional suffix. "…>图 3A" gives a figure numbered " 3A", and PSDocImage trims it.
            strFilePtn = "<IMG[^>]*" + Regex.Escape(strInfo) + "[^>]+>(&nbsp;|\s)*(?<IMG_KEY>[图表化数]|公式)(?<IMG_NO>[\s\(（]*?[\d一二三四五六七八九十]+[\(（\-‐―－A-Za-zＡ-Ｚａ-ｚα-ω\)）]*)"
            blnMatched = False
            typ = PSDocImage.IMAGE_TYPE.Unknown
            strFigNo = ""
            mtches = Regex.Matches("" + strBodyInfo, strFilePtn, RegexOptions.IgnoreCase)
            For Each mt In mtches
                Dim strKig As String = "" + mt.Groups("IMG_KEY").Value
                Select Case strKig
                    Case "图"
                        typ = PSDocImage.IMAGE_TYPE.Figure
                    Case "表"
                        typ = PSDocImage.IMAGE_TYPE.Table
                    Case "化"
                        typ = PSDocImage.IMAGE_TYPE.Chem
                    Case "数"
                        typ = PSDocImage.IMAGE_TYPE.Math
                    Case "公式"
                        typ = PSDocImage.IMAGE_TYPE.Math2
                End Select
                ' Chinese numerals go through ConvOrdinalToNumber2; other numbers go through
                ' ConvNarrowChar to narrow form.
                mt2 = Regex.Match("" + mt.Groups("IMG_NO").Value, "[一二三四五六七八九十]+")
                If mt2.Success Then
                    strFigNo = ConvOrdinalToNumber2(mt.Groups("IMG_NO").Value)
                Else
                    strFigNo = ConvNarrowChar(mt.Groups("IMG_NO").Value)
                End If
                Dim img As IMAGE_INFO
                img = New IMAGE_INFO(typ, strFigNo, strInfo)
                ' If this type, number and file were already recorded by an earlier image, the
                ' next caption match is tried; the loop stops at the first new one. With no
                ' caption, the type stays Unknown and the number empty.
                If Not lst.Contains(img) Then
                    lst.Add(img)
                    blnMatched = True
                    Exit For
                End If
            Next

            ' The name uses the 1-based position among all img elements, captioned or not, so
            ' "img_0001" is the first image on the page.
            strFile = "img_" + Format(intIdx, "0000")
            psi = New PSDocImage(typ, strFile, strInfo, strFigNo)
            If Not psi.TempFile Is Nothing Then
                m_lstDocImg.Add(psi)
                ' The new tag is appended after the original element and refers to the normalised
                ' temp copy. Images whose file could not be read get no tag and no list entry.
                element.OuterHtml += Replace(strImageTag, "##SOURCE##", psi.LocalFileName)
            End If
        Next

    End Sub

    ''' <summary>
    ''' For XML input, images are anchors linking to TIFF files. Each TIFF is split into per-page
    ''' temp files once and cached by path. The page is taken from the number that ends the anchor
    ''' text, and type and number from a 【图…】, 【表…】, 【化…】 or 【数…】 heading just before that text. A
    ''' TIFF anchor is replaced by a marker-wrapped img tag, or removed when no image could be made.
    ''' Anchors with another extension are left as they are.
    ''' </summary>
    Private Sub GetImageListOnXML(doc As HtmlDocument)
        Dim mt, mt2 As Match
        Dim intIdx As Integer = 0
        Dim psi As PSDocImage
        Dim intPixPer1mm As Integer = Math.Max(4015, 2677)
        Dim dicRect As Dictionary(Of String, List(Of clsUtil_CW.TempFile))
        Dim dicTmpFile As New Dictionary(Of String, String)

        dicRect = New Dictionary(Of String, List(Of clsUtil_CW.TempFile))
        Dim strBodyInfo As String = doc.Body.InnerText
        ' 【第N图】 headings become 【图N】, so the caption pattern below handles both spellings.
        strBodyInfo = Regex.Replace("" + strBodyInfo, "【第([^图】]+)图】", "【图$1】")

        Dim strImageTag As String = "<IMG src=""##SOURCE##"" border=""0"">"
        strImageTag = Replace(strImageTag, "<", DOC_IMAGE_START)
        strImageTag = Replace(strImageTag, ">", DOC_IMAGE_END)
        Dim lstElm As HtmlElementCollection = doc.GetElementsByTagName("A")
        For Each element As HtmlElement In lstElm
            Dim strImgFile As String
            Dim strLnkName = element.GetAttribute("href")
            If strLnkName = "" Then Continue For
            Dim uriLnkName As Uri = New Uri(strLnkName)
            strImgFile = uriLnkName.LocalPath
            Dim strExt As String = LCase(Path.GetExtension(strImgFile))
            Select Case strExt
                Case LCase(".tif"), LCase(".tiff")
                    Dim blnExportImage As Boolean = False
                    Dim strDispName As String = element.InnerText

                    If m_blnReqImages Then
                        Try
                            If File.Exists(strImgFile) Then
                                Dim lstTmp As List(Of clsUtil_CW.TempFile)
                                Dim strImgName As String

                                psi = Nothing
                                If dicRect.ContainsKey(strImgFile) Then
                                    lstTmp = dicRect.Item(strImgFile)
                                Else
                                    lstTmp = GetTempImageFileList(strImgFile)
                                    dicRect.Add(strImgFile, lstTmp)
                                End If
                                strImgName = ""
                                ' A repeated anchor text reuses the image made for its first
                                ' occurrence, found through FileID, so the same picture gets one
                                ' list entry.
                                If dicTmpFile.ContainsKey(strDispName) Then
                                    strImgName = dicTmpFile.Item(strDispName)
                                    psi = m_lstDocImg.Find(Function(x) x.FileID = strImgName)
                                Else
                                    mt = Regex.Match("" + strDispName, "(\d+)\s*$")
                                    If mt.Success Then
                                        Dim strInfo As String = mt.Groups(1).Value
                                        Dim intPage As Integer
                                        If Integer.TryParse(strInfo, intPage) Then
                                            Dim ptn As String = "【([图表化数])([^】]+)】\s*" + Regex.Escape(strDispName)
                                            Dim intFigNo As String = ""
                                            Dim typ As PSDocImage.IMAGE_TYPE = PSDocImage.IMAGE_TYPE.Unknown
                                            mt2 = Regex.Match("" + strBodyInfo, ptn, RegexOptions.IgnoreCase)
                                            If mt2.Success Then
                                                Select Case mt2.Groups(1).Value
                                                    Case "图"
                                                        typ = PSDocImage.IMAGE_TYPE.Figure
                                                    Case "表"
                                                        typ = PSDocImage.IMAGE_TYPE.Table
                                                    Case "化"
                                                        typ = PSDocImage.IMAGE_TYPE.Chem
                                                    Case "数"
                                                        typ = PSDocImage.IMAGE_TYPE.Math
                                                End Select

                                                intFigNo = mt2.Groups(2).Value
                                                strImgName = "img_" + Format(intIdx, "0000")
                                                ' The page number is 1-based. A number beyond the
                                                ' TIFF's page count throws; the error is logged
                                                ' below and the anchor removed.
                                                Dim tmpIng As clsUtil_CW.TempFile = lstTmp(intPage - 1)
                                                ' Names start at img_0000 and count only the images
                                                ' made here.
                                                psi = New PSDocImage(typ, strImgName + ".png", tmpIng, intFigNo)
                                                dicTmpFile.Add(strDispName, strImgName)
                                                intIdx += 1
                                            End If
                                        End If
                                    End If
                                End If
                                If Not strImgName = "" AndAlso Not psi.TempFile Is Nothing Then
                                    If Not m_lstDocImg.Contains(psi) Then
                                        m_lstDocImg.Add(psi)
                                    End If
                                    element.OuterHtml = Replace(strImageTag, "##SOURCE##", psi.LocalFileName)
                                    blnExportImage = True
                                End If
                            End If
                        Catch ex As Exception
                            WriteLog("clsDocText.GetImageListOnXML", ERR_LEVEL.WAR, ex.ToString + vbCrLf + strImgFile)
                        End Try

                        If Not blnExportImage Then
                            element.OuterHtml = ""
                        End If

                    Else
                        ' When images are not requested, an anchor that follows a 【图…】 heading
                        ' becomes the marker-wrapped tag with its ##SOURCE## placeholder left in,
                        ' so the figure heading logic still sees an image tag.
                        Dim ptn As String = "【图[\dＡ-Ｚａ-ｚA-Za-z\-\.\(\)]+】\s*" + Regex.Escape(strDispName)
                        Dim mtDisp As Match = Regex.Match("" + strBodyInfo, ptn, RegexOptions.IgnoreCase)
                        If mtDisp.Success Then
                            element.OuterHtml = strImageTag
                        End If
                    End If

            End Select
        Next

    End Sub

    '電子出願の「附図：」グループの画像リストを保存する。
    Private Sub SaveFigureTempImage(psi As PSDocImage)
        ' Turns one figure image into a figure entry. CheckImageNo checks the caption number. Any
        ' result other than Err adds the entry and, if the image was reduced, a size warning. Any
        ' result other than Ok adds a warning; for Err its message is replaced with a fixed one,
        ' and the image is left out.
        Dim strExport As String
        Dim strErr As String

        Dim strNo As String = psi.ImageNo
        Dim tmp As clsUtil_CW.TempFile = psi.TempFile
        strErr = ""
        strExport = strNo
        If Not tmp Is Nothing Then
            Dim strImageTag As String = "【图" + strNo + "】"
            Dim blnCheck As clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL
            blnCheck = clsPatStory_DocCommon_CW.CheckImageNo(strExport, strErr, "附图号")
            If Not blnCheck = clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL.Err Then
                Dim imgInfo As clsPatStory_DocCommon_CW.ImageInfo
                imgInfo = New clsPatStory_DocCommon_CW.ImageInfo(clsPatStory_Common_CW_BL.IMAGE_TYPE.Figure, tmp, clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, m_blnConvImageFormat)
                m_lstImgFigure.Add(New clsPatStory_DocCommon_CW.DocDataImage(strNo, imgInfo))
                If Not m_dtc Is Nothing AndAlso psi.IsShrunkImage Then
                    Dim sizOrg As Size = psi.OriginalImageSize
                    m_dtc.AddWarn("FIGURE", "FIGURE" + vbTab + strNo, strImageTag, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, GetStringFormat("图像尺寸是超过规定的{0}×{1}像素的（{2}×{3}），缩小图像并读入。", {"2677", "4015", sizOrg.Width.ToString, sizOrg.Height.ToString}))
                End If
            End If
            If Not m_dtc Is Nothing AndAlso Not blnCheck = clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL.Ok Then
                If blnCheck = clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL.Err Then
                    strErr = GetStringFormat("因为它没有为数字{0}在这个软件识别，就被取消了这一形象的读数。", {strImageTag})
                End If
                m_dtc.AddWarn("FIGURE", "FIGURE" + vbTab + strNo, strImageTag, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, strErr)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds to the table-etc list only those table, chemical or math images whose local file name
    ''' appears in an img tag of this section's text. The type sets the numeric ID passed on: table
    ''' 0, chemical 1, math 2, the 公式 form 3.
    ''' </summary>
    Private Sub SaveTableEtcImage(strDoc As String, strHtml As String)
        Dim lstImgPage As List(Of PSDocImage) = m_lstDocImg.FindAll(Function(x) x.ImageType = PSDocImage.IMAGE_TYPE.Table OrElse _
                                                                                x.ImageType = PSDocImage.IMAGE_TYPE.Chem OrElse _
                                                                                x.ImageType = PSDocImage.IMAGE_TYPE.Math OrElse _
                                                                                x.ImageType = PSDocImage.IMAGE_TYPE.Math2)
        Dim mtch As Match
        Dim strPtnFmt As String = "<img[^>]+{0}[^>]*>"
        For Each psi In lstImgPage
            mtch = Regex.Match("" + strHtml, String.Format(strPtnFmt, Regex.Escape(psi.LocalFileName)), RegexOptions.IgnoreCase)
            If mtch.Success Then
                Select Case psi.ImageType
                    Case PSDocImage.IMAGE_TYPE.Table
                        SaveTableEtcTempImage(psi, strDoc, 0)
                    Case PSDocImage.IMAGE_TYPE.Chem
                        SaveTableEtcTempImage(psi, strDoc, 1)
                    Case PSDocImage.IMAGE_TYPE.Math
                        SaveTableEtcTempImage(psi, strDoc, 2)
                    Case PSDocImage.IMAGE_TYPE.Math2
                        SaveTableEtcTempImage(psi, strDoc, 3)
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same checks and warnings as SaveFigureTempImage, for table-etc images. The heading shown in
    ''' warnings is built from the first character of GetTableEtcName(intID) and the number, and the
    ''' entry records the document key and ID.
    ''' </summary>
    Private Sub SaveTableEtcTempImage(psi As PSDocImage, strDoc As String, intID As Integer)
        Dim strExport As String
        Dim strFileName As String
        Dim strErr As String

        Dim strNo As String = psi.ImageNo
        Dim tmp As clsUtil_CW.TempFile = psi.TempFile
        strErr = ""
        strExport = strNo
        If Not tmp Is Nothing Then
            strFileName = GetTableEtcName(intID)
            Dim strImageTag As String = "【" + Microsoft.VisualBasic.Left(strFileName, 1) + strNo + "】"
            Dim blnCheck As clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL
            blnCheck = clsPatStory_DocCommon_CW.CheckImageNo(strExport, strErr, strFileName + "编号")
            If Not blnCheck = clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL.Err Then
                Dim imgInfo As clsPatStory_DocCommon_CW.ImageInfo
                imgInfo = New clsPatStory_DocCommon_CW.ImageInfo(ConvTableEtcToImageType(CType(intID, TABLE_ETC)), tmp, clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, m_blnConvImageFormat)
                m_lstImgTableEtc.Add(New clsPatStory_DocCommon_CW.DocDataImage(strDoc, intID, strNo, imgInfo))
                If Not m_dtc Is Nothing AndAlso psi.IsShrunkImage Then
                    Dim sizOrg As Size = psi.OriginalImageSize
                    m_dtc.AddWarn(strDoc, "TABLE_ETC" + vbTab + intID.ToString + vbTab + strNo, strImageTag, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, GetStringFormat("图像尺寸是超过规定的{0}×{1}像素的（{2}×{3}），缩小图像并读入。", {"2677", "4015", sizOrg.Width.ToString, sizOrg.Height.ToString}))
                End If
            End If
            If Not m_dtc Is Nothing AndAlso Not blnCheck = clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL.Ok Then
                If blnCheck = clsPatStory_DocCommon_CW.IMAGE_NO_CHECK_LEVEL.Err Then
                    strErr = GetStringFormat("因为它没有为数字{0}在这个软件识别，就被取消了这一形象的读数。", {strImageTag})
                End If
                m_dtc.AddWarn(strDoc, "TABLE_ETC" + vbTab + intID.ToString + vbTab + strNo, strImageTag, clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE.Format, clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE.Both, clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE.Others, strErr)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Finds 【keyN】 headings, keeps the first position of each number, and sorts them by position.
    ''' Each entry gets the text between its heading and the next one; the last gets the rest of the
    ''' text. It then lists numbers 1 to the highest found, in order. Example: "【段1】a【段2】b" gives 1
    ''' → "a" and 2 → "b".
    ''' </summary>
    Private Function GetLstFromTxtWithNum(strText As String, strKey As String) As List(Of KEYWORD_POS)
        Dim lstKeyPos As New List(Of KEYWORD_POS)
        Dim lstText As New List(Of KEYWORD_POS)
        Dim hs As New Hashtable
        Dim i, intPos, intLen, intMax As Integer
        Dim kp As KEYWORD_POS
        Dim mtch As Match

        intMax = 0

        Dim mtches As MatchCollection = Regex.Matches("" + strText, Regex.Escape("【" + strKey) + "(\d+)" + Regex.Escape("】"))
        For Each mtch In mtches
            Dim strKeyWord As String
            If Integer.TryParse(NullToZero(mtch.Groups(1).Value), i) Then
                If Not lstKeyPos.Exists(Function(x) x.ID = i) Then
                    strKeyWord = mtch.Value
                    ' InStr gives the 1-based position of the first occurrence of this heading,
                    ' matching the 1-based Mid calls below.
                    intPos = InStr(strText, strKeyWord)
                    If intPos > 0 Then
                        lstKeyPos.Add(New KEYWORD_POS(i, strKeyWord, intPos))
                        If i > intMax Then
                            intMax = i
                        End If
                    End If
                End If
            End If

        Next
        lstKeyPos = lstKeyPos.OrderBy(Function(s) s.Pos).ToList

        For i = 0 To lstKeyPos.Count - 1
            intPos = lstKeyPos(i).Pos
            intLen = Len(lstKeyPos(i).KeyWord)
            Dim strInfo As String
            If i = lstKeyPos.Count - 1 Then
                strInfo = Mid(strText, intPos + intLen)
            Else
                Dim intPosNext As Integer = lstKeyPos(i + 1).Pos
                strInfo = Mid(strText, intPos + intLen, intPosNext - intPos - intLen)
            End If
            lstKeyPos(i) = lstKeyPos(i).SetText(strInfo)
        Next

        For i = 1 To intMax
            Dim idx As Integer = i
            kp = lstKeyPos.Find(Function(x) x.ID = idx)
            kp.ID = i
            kp.Pos = i
            lstText.Add(kp)
        Next

        lstText = lstText.OrderBy(Function(s) s.Pos).ToList
        Return lstText
    End Function

    ''' <summary>
    ''' Wraps 【key + number】 headings in double braces. With key 图, "【图3A】" becomes "{{图3A}}". With
    ''' an empty key only plain digits match, so "【12】" becomes "{{12}}" while "【图3】" stays as it
    ''' is.
    ''' </summary>
    Private Function ReplaceBlacket(strText As String, strItemKey As String) As String
        Dim strInfo As String
        Dim strPtnNum As String
        If strItemKey = "" Then
            strPtnNum = "\d+"
        Else
            strPtnNum = "[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*"
        End If
        strInfo = Regex.Replace("" + strText, Regex.Escape("【") + "(" + Regex.Escape("" + strItemKey) + strPtnNum + ")" + Regex.Escape("】"), "{{$1}}")
        Return "" + strInfo
    End Function

    ''' <summary>
    ''' Makes every angle bracket full-width except in sup, sub, img and u tags. Each distinct tag
    ''' is swapped for a numbered placeholder, brackets are converted, and the placeholders are
    ''' swapped back. Example: "a&lt;b &lt;sup&gt;2&lt;/sup&gt;" becomes "a＜b
    ''' &lt;sup&gt;2&lt;/sup&gt;".
    ''' </summary>
    Private Function ConvNarrowGtLtCharToWide(strText As String) As String
        Dim strNarrowLt = "<"
        Dim strNarrowGt = ">"
        Dim strWideLt = "＜"
        Dim strWideGt = "＞"
        Dim mt As Match
        Dim mtches As MatchCollection
        Dim strKeepTag As String
        Dim strConvTag = "＠＄＆％{0}＆％＄＠"
        Dim lstReplace = New List(Of KeyValuePair(Of String, String))

        Dim strInfo As String = "" + strText
        mtches = Regex.Matches("" + strText, "</?(su[pb]|img|u)[^>]*>", RegexOptions.IgnoreCase)
        For Each mt In mtches
            strKeepTag = mt.Value
            If Not lstReplace.Exists(Function(x) x.Key = strKeepTag) Then
                Dim strConv As String = GetStringFormat(strConvTag, {CStr(lstReplace.Count)})
                strInfo = Replace(strInfo, strKeepTag, strConv)
                lstReplace.Add(New KeyValuePair(Of String, String)(strKeepTag, strConv))
            End If
        Next

        strInfo = Replace(strInfo, strNarrowLt, strWideLt)
        strInfo = Replace(strInfo, strNarrowGt, strWideGt)

        For Each pr As KeyValuePair(Of String, String) In lstReplace
            strInfo = Replace(strInfo, pr.Value, pr.Key)
        Next

        Return strInfo
    End Function

    ''' <summary>
    ''' Saves a copy of the Word file as HTML at m_strHtmlFile. Any error is logged with the last
    ''' step tag in strErr and stored in m_exConvert instead of being thrown, because this can run
    ''' on a worker thread.
    ''' </summary>
    Private Sub ConvDocToHTML()
        Dim appWord As Object = Nothing  'アプリケーションオブジェクト
        Dim docsWord As Object = Nothing 'ドキュメントコレクション
        Dim docWord As Object = Nothing  'ドキュメント
        Dim rngWord As Object = Nothing  'ドキュメント内のレンジオブジェクト
        Dim fntWord As Object = Nothing  'フォントオブジェクト
        Dim selWord As Object = Nothing  '選択オブジェクト

        Dim shapes As Object = Nothing
        Dim shape As Object = Nothing
        Dim rngShape As Object = Nothing
        Dim blnCreateWord As Boolean = False
        Dim rngFind As Object = Nothing
        Dim docNew As Object = Nothing
        Dim rngNew As Object = Nothing

        Dim wndAct As Object = Nothing
        Dim actWnd As Object = Nothing
        Dim actView As Object = Nothing
        Dim paneView As Object = Nothing
        Dim actPne As Object = Nothing

        Dim sec, hdf, rng As Object
        Dim intPosTitle As Integer
        Dim strTitle As String
        Dim strErr As String = "" ' エラー位置

        Try
            Using objTempPath As New clsUtil_CW.TempFolder
                Dim strTmpFile As String
                ' The file is copied into a temp folder under a new name and inserted into a new
                ' blank document, so the original file is never opened in Word.
                strTmpFile = objTempPath.CopyFile(m_strDocFile, objTempPath.ID + Path.GetExtension(m_strDocFile))

                Try
                    'WORD アプリケーション起動
                    Try
                        ' A running Word instance is reused; only when none is found is a new one
                        ' created and flagged, so Finally quits only an instance this method
                        ' started.
                        appWord = GetObject(, "Word.Application")
                        appWord.WindowState = 0
                    Catch ex As Exception
                        appWord = CreateObject("Word.Application")
                        blnCreateWord = True
                    End Try
                    appWord.DisplayAlerts = False
                    strErr = "1"
                    docsWord = appWord.Documents
                    strErr = "2"
                    docWord = docsWord.Add
                    strErr = "3"
                    selWord = appWord.Selection
                    strErr = "4"
                    selWord.InsertFile(strTmpFile)

                    strErr = "5"
                    rngWord = docWord.Content
                    strErr = "6"
                    fntWord = rngWord.Font
                    strErr = "7"
                    ' Resets the raised or lowered position of all text to zero.
                    fntWord.Position = 0
                    strErr = "7.0"
                    ' Overtype is turned off so that the header titles typed below are inserted
                    ' rather than written over the body.
                    If appWord.Options.Overtype Then
                        appWord.Options.Overtype = False
                    End If
                    Dim strCurTitle As String
                    strCurTitle = ""
                    intPosTitle = 0
                    ' For each distinct non-empty header text, the text and a line feed are typed
                    ' at the top of the page where that header's range ends. In the Word object
                    ' model, Information(3) is that page number and GoTo(What:=1, Which:=1,
                    ' Count:=n) moves to absolute page n. A header that repeats the previous title
                    ' is not typed again.
                    selWord.GoTo(What:=0, Which:=1)
                    For Each sec In docWord.Sections
                        For Each hdf In sec.Headers
                            rng = Nothing
                            rng = hdf.Range
                            intPosTitle = rng.Information(3)
                            MRComObject(rng)

                            strTitle = hdf.Range.Text.Trim()
                            If strTitle.Length > 0 AndAlso Not strCurTitle = strTitle Then
                                selWord.GoTo(What:=1, Which:=1, Count:=intPosTitle)

                                selWord.TypeText(strTitle + vbLf)
                                strCurTitle = strTitle
                            End If
                            MRComObject(hdf)
                        Next
                    Next
                    If m_blnReqImages Then
                        ' オートシェイプ（写真を含む）の情報収集
                        Dim dicOleSize As New Dictionary(Of Integer, Size)
                        ' Each embedded OLE object gets a 1-based number, and its pixel size is
                        ' computed from its height in points. Height 72 gives floor(72 × 25.4 /
                        ' 18360 × 4015) = 399, and width 144 then gives floor(399 × 144 / 72) =
                        ' 798. The numbered marker is written at the start of the object's range.
                        strErr = "7.1"
                        shapes = rngWord.InlineShapes
                        Dim intOleCount As Integer = 0
                        For Each shape In shapes
                            If shape.Type = 1 Then '    Type::wdInlineShapeEmbeddedOLEObject
                                intOleCount += 1
                                rngShape = shape.Range
                                Dim sngWidth As Single = shape.Width
                                Dim sngHeight As Single = shape.Height
                                Dim intHeight As Integer = Math.Floor(sngHeight * 25.4 / 18360 * 4015)
                                Dim intWidth As Integer = Math.Floor(intHeight * sngWidth / sngHeight)
                                dicOleSize.Add(intOleCount, New Size(intWidth, intHeight))
                                rngShape.Collapse(1)
                                rngShape.Text = GetStringFormat(OLE_MARK_FMT, {intOleCount.ToString})
                                MRComObject(rngShape)
                            End If
                            MRComObject(shape)
                        Next

                        strErr = "7.2"
                        ' To get pictures of the OLE objects, the whole document is copied into a
                        ' new document saved as .docx, which is then unzipped into the work
                        ' folder. The relationships file maps ids to emf or png media. The
                        ' document XML is stripped to text, keeping only the v:imagedata
                        ' attributes wrapped in marker strings. Each OLE marker followed by such
                        ' attributes gives the picture for that number.
                        If intOleCount > 0 Then
                            m_blnExistOLE = True
                            'シェイプのコンバート
                            rngFind = selWord.Range
                            selWord.WholeStory()
                            selWord.Copy()

                            docNew = docsWord.Add

                            wndAct = docNew.ActiveWindow
                            Dim strZip As String = Path.Combine(m_strWorkPath, "test.docx")

                            rngNew = wndAct.Selection
                            rngNew.Paste()
                            docNew.SaveAs(FileName:=strZip, FileFormat:=12)
                            docNew.Close(0)
                            rngFind.Select()
                            ZipFile.ExtractToDirectory(strZip, m_strWorkPath)
                            Dim ds As New DataSet
                            ds.ReadXml(Path.Combine(m_strWorkPath, "word\_rels\document.xml.rels"))
                            Dim rels As DataTable = ds.Tables("Relationship")
                            Dim arydrImg() As DataRow = rels.Rows.Cast(Of DataRow).Select(Function(r) CType(r, DataRow)).Where(Function(r) Regex.IsMatch("" & r("Target"), "\.(emf|png)$", RegexOptions.IgnoreCase)).ToArray()
                            Dim dicRelID As New Dictionary(Of String, String)
                            For Each drImg In arydrImg
                                Dim strRelID As String = "" & drImg("Id")
                                If Not dicRelID.ContainsKey(strRelID) Then
                                    Dim strImgPath As String = Path.Combine("word", Replace("" & drImg("Target"), "/", "\"))
                                    dicRelID.Add(strRelID, strImgPath)
                                End If
                            Next

                            Dim strDoc As String = Nothing
                            Using sr As New StreamReader(Path.Combine(m_strWorkPath, "word\document.xml"))
                                strDoc = sr.ReadToEnd()
                            End Using
                            strDoc = Regex.Replace("" + strDoc, "<v:imagedata\s+([^>]+)>", "＃＄％＆＃＄％＆$1＆＃％＄＆＃％＄", RegexOptions.IgnoreCase)
                            strDoc = Regex.Replace("" + strDoc, "<w:instrText(\s+([^>]+))?>[\s\S]*?</w:instrText>", "")
                            strDoc = Regex.Replace("" + strDoc, "<[^>]+>", "", RegexOptions.IgnoreCase)
                            strDoc = Replace(strDoc, vbLf, "")
                            strDoc = Replace(strDoc, vbCr, "")

                            Dim strImgPth As String = Path.Combine(m_strWorkPath, OLE_IMG_PATH)
                            CreateDir(strImgPth)

                            ' The matched picture is written to images\oleN.png under the HTML's
                            ' folder. EMF files are drawn at the computed size by SaveOLEImage;
                            ' PNG files are copied as they are.
                            Dim mtches As MatchCollection = Regex.Matches("" + strDoc, GetStringFormat(OLE_MARK_FMT, {"([0-9]+)"}) + "\s*(＃＄％＆＃＄％＆.+?＆＃％＄＆＃％＄)")
                            For Each mt As Match In mtches
                                Dim strOLEId As String = mt.Groups(1).Value
                                Dim intOLENo As Integer = 0
                                If Integer.TryParse(strOLEId, intOLENo) AndAlso dicOleSize.ContainsKey(intOLENo) Then
                                    Dim si As Size = dicOleSize(intOLENo)
                                    Dim strInfo As String = mt.Groups(2).Value
                                    Dim mtInfo As Match = Regex.Match("" + strInfo, "r:id=""([^""]+)""")
                                    If mtInfo.Success Then
                                        Dim strRelID As String = mtInfo.Groups(1).Value
                                        If dicRelID.ContainsKey(strRelID) Then
                                            Dim strImgFileFrom As String = Path.Combine(m_strWorkPath, dicRelID(strRelID))
                                            If File.Exists(strImgFileFrom) Then
                                                If LCase(Path.GetExtension(strImgFileFrom)) = ".emf" Then
                                                    SaveOLEImage(strImgFileFrom, strImgPth, intOLENo, si)
                                                Else
                                                    Dim strImgFileTo As String = Path.Combine(strImgPth, OLE_IMG_FILE_PRE + intOLENo.ToString + ".png")
                                                    File.Copy(strImgFileFrom, strImgFileTo, True)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' The OLE objects are deleted after their markers were placed, so
                            ' Word's HTML export keeps only the marker text, which GetDataFromHtml
                            ' replaces with an img tag.
                            For Each shape In shapes
                                If shape.Type = 1 Then '    Type::wdInlineShapeEmbeddedOLEObject
                                    ' 図形描画を削除する。
                                    shape.Delete()
                                End If
                                MRComObject(shape)
                            Next
                        End If
                    End If

                    'HTML形式（MS対応）で保存
                    strErr = "8"
                    ' Format 8 saves the document as HTML, with its image files beside it.
                    docWord.SaveAs(FileName:=m_strHtmlFile, FileFormat:=8)

                    strErr = "8.5"
                    actWnd = appWord.ActiveWindow
                    actView = actWnd.View
                    paneView = actWnd.ActivePane
                    actPne = paneView.View
                    If actView.SplitSpecial = 0 Then
                        actPne.Type = 3
                    Else
                        actView.Type = 3
                    End If
                    Return
                Finally
                    'WORDの設定を復帰
                    If Not appWord Is Nothing Then
                        ' COM references are released in roughly reverse order of creation. If
                        ' closing the document fails, the instance is also marked for quitting. A
                        ' reused instance only gets its alert setting back.
                        MRComObject(actPne)
                        MRComObject(paneView)
                        MRComObject(actView)
                        MRComObject(actWnd)
                        MRComObject(rngNew)
                        MRComObject(wndAct)
                        MRComObject(docNew)
                        MRComObject(rngShape)
                        MRComObject(shape)
                        MRComObject(shapes)
                        MRComObject(fntWord)
                        MRComObject(rngWord)
                        MRComObject(selWord)
                        strErr = "9"
                        If Not docWord Is Nothing Then
                            Try
                                strErr = "10"
                                docWord.Close(False)
                            Catch exDocClose As Exception
                                blnCreateWord = True
                                WriteLog("clsDocText.ConvDocToHTML", ERR_LEVEL.ERR, exDocClose.ToString + vbCrLf + "No:" + strErr)
                            End Try
                        End If
                        strErr = "11"
                        MRComObject(docWord)
                        strErr = "12"
                        MRComObject(docsWord)

                        If blnCreateWord Then
                            strErr = "13"
                            appWord.Quit()
                        Else
                            strErr = "14"
                            appWord.DisplayAlerts = True
                        End If
                        strErr = "15"

                        MRComObject(appWord)
                    End If
                End Try
            End Using
        Catch ex As Exception
            WriteLog("clsDocText.ConvDocToHTML", ERR_LEVEL.ERR, ex.ToString + vbCrLf + "No:" + strErr)
            m_exConvert = ex
        End Try
    End Sub

    ''' <summary>
    ''' Draws the metafile onto a white 24-bit bitmap of the given size, stretched to fill it, and
    ''' saves it as images\oleN.png.
    ''' </summary>
    Private Sub SaveOLEImage(strOLEFile As String, strSavePath As String, intOLEId As Integer, siz As Size)
        Dim intWidth As Integer = siz.Width
        Dim intHeight As Integer = siz.Height

        Using bmp As New Bitmap(intWidth, intHeight, PixelFormat.Format24bppRgb)
            Using gr As Graphics = Graphics.FromImage(bmp)
                gr.Clear(Color.White)
                Using mf = New Metafile(strOLEFile)
                    gr.DrawImage(mf, 0, 0, intWidth, intHeight)
                End Using
            End Using
            Dim strFile As String = Path.Combine(strSavePath, OLE_IMG_FILE_PRE + intOLEId.ToString + ".png")
            bmp.Save(strFile, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Renders one PDF page with Ghostscript once and caches the bitmap in dicPageBmp, which the
    ''' caller owns. It then crops recImg from the page and saves it as PNG. The crop adds 4 units
    ''' to width and height and scales by 4.17; Y is measured from the page bottom. Rect (10, 20,
    ''' 100, 50) on a page 3508 pixels high gives width 434, height 226, X 41 and Y 3508 − 83 − 226
    ''' + 2 = 3201. The output size defaults to the rectangle's size. With no Ghostscript nothing
    ''' happens; an empty rectangle stops after rendering.
    ''' </summary>
    Private Sub GetImageInPdfPage(dicPageBmp As Dictionary(Of Integer, Bitmap), strPdfPath As String, strWorkPath As String, strSaveImgFile As String, intPage As Integer, recImg As RectangleF, Optional intWidth As Integer = 0, Optional intHeight As Integer = 0)
        Dim bmp As Bitmap = Nothing
        If Not m_strGSExePath = "" Then
            If dicPageBmp.ContainsKey(intPage) Then
                bmp = dicPageBmp.Item(intPage)
            End If

            If bmp Is Nothing Then
                Dim strSavePdfImgFile, strArgs As String
                Dim p As Process
                Dim psi As ProcessStartInfo
                Dim sReader As StreamReader
                Dim strOutput As String, int As Integer

                strSavePdfImgFile = Path.Combine(strWorkPath, String.Format("page_{0}.png", intPage))
                strArgs = String.Format(GS_ARGUMENT, strPdfPath, strSavePdfImgFile, intPage)
                psi = New ProcessStartInfo(m_strGSExePath)
                psi.Arguments = strArgs
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.CreateNoWindow = True
                ' アプリケーションの起動
                p = Process.Start(psi)
                sReader = p.StandardOutput
                ' Standard output is read to the end before waiting, so a full output pipe cannot
                ' stall the child process. A nonzero exit code is logged with that output and
                ' raised as an error.
                strOutput = sReader.ReadToEnd()
                ' 終了待ち
                p.WaitForExit()
                int = p.ExitCode
                p.Dispose()
                If int = 0 Then
                    bmp = New Bitmap(strSavePdfImgFile)
                    dicPageBmp.Add(intPage, bmp)
                Else
                    WriteLog("clsDocText.ConvPdfToHTML", ERR_LEVEL.WAR, "Ghostscript Error" + vbCrLf + strOutput)
                    Throw New ApplicationException("发生了GhostScript错误。")
                End If
            End If
            If intWidth <= 0 Then
                intWidth = CInt(recImg.Width)
            End If
            If intHeight <= 0 Then
                intHeight = CInt(recImg.Height)
            End If
            If recImg = RectangleF.Empty Then
                Return
            End If

            Dim intW As Integer = Math.Ceiling((recImg.Width + 4) * 4.17F)
            Dim intH As Integer = Math.Ceiling((recImg.Height + 4) * 4.17F)
            Dim intX As Integer = Math.Floor(recImg.X * 4.17F)
            Dim intY As Integer = bmp.Height - Math.Floor(recImg.Y * 4.17F) - intH + 2
            Using bmpSrc As New Bitmap(intW, intH, PixelFormat.Format24bppRgb)
                Using gr As Graphics = Graphics.FromImage(bmpSrc)

                    gr.Clear(Color.White)
                    gr.DrawImage(bmp, New Rectangle(Point.Empty, bmpSrc.Size), New Rectangle(intX, intY, intW, intH), GraphicsUnit.Pixel)
                End Using
                Using bmpDst As New Bitmap(bmpSrc, intWidth, intHeight)
                    bmpDst.Save(strSaveImgFile, ImageFormat.Png)
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Places the page number and a "{0}" slot in the name, giving a pattern such as img_3_{0}.png
    ''' for page 3, in which an image index can be filled in later.
    ''' </summary>
    Private Function GetPdfImageFilePtn(intPage As Integer) As String
        Return GetStringFormat("img_{0}.png", {intPage.ToString + "_{0}"})
    End Function

    ''' <summary>
    ''' Splits the image file into temp files on a separate background thread, but Join makes the
    ''' call synchronous. The path and the result pass through the two instance fields.
    ''' </summary>
    Private Function GetTempImageFileList(strImgFile As String) As List(Of clsUtil_CW.TempFile)
        m_lstTmpImg_Th = Nothing
        m_strImgFile_Th = strImgFile
        Dim thImgFile As New Thread(AddressOf GetTempImageFileList_Th)
        thImgFile.IsBackground = True
        thImgFile.Start()
        thImgFile.Join()
        Return m_lstTmpImg_Th
    End Function

    ''' <summary>
    ''' A failure yields an empty list, so any page lookup on it throws, and GetImageListOnXML
    ''' catches and logs that. The worker thread's own dispatcher is shut down whether or not the
    ''' call succeeded.
    ''' </summary>
    Private Sub GetTempImageFileList_Th()
        Try
            m_lstTmpImg_Th = clsPatStory_Common_CW_BL.GetTempImageFileList(m_strImgFile_Th)
        Catch ex As Exception
            m_lstTmpImg_Th = New List(Of clsUtil_CW.TempFile)()
        Finally
            System.Windows.Threading.Dispatcher.CurrentDispatcher.InvokeShutdown()
        End Try


    End Sub
End Class

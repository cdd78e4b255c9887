' Lets the user pick image files (TIFF pages, PDF pages rendered by Ghostscript, or other images)
' and inserts them as inline pictures into a Word document next to matching figure, table or
' formula numbers. The constructor runs SetInit, which reads the document's sections and stores
' the image numbers found in them in m_dicDocImageNo. Ready becomes true only if SetInit succeeds;
' otherwise Load closes the form. Once the form is shown, the bwPrepareImage worker turns the
' files into LoadImageInfo entries on a background thread and reports progress to the bar and
' labels. When the worker completes, a selection dialog pairs images with numbers, and InsertImage
' finds each number's paragraph and adds the picture inside one undo record.
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Media.Imaging

Imports iTextSharp.text.pdf
Imports iTextSharp.text.xml

Public Class dlgInsertImage_CW
#Region "定数"
    ''' <summary>
    ''' Format for the error box: {0} is the caller's message, followed by a line telling the user
    ''' that processing stops.
    ''' </summary>
    Private Const ERR_DISP_FMT As String = _
        "{0}" & vbCrLf & _
        "中止处理。"
#End Region

#Region "クラス"
    ''' <summary>
    ''' One document section found by SetInit: its ID, its display title and its start position.
    ''' Instances are collected in m_lstDocTitle.
    ''' </summary>
    Private Class DocTitleInfo
        Private m_strDocID As String
        Private m_strTitle As String

        Public Sub New(strDocID As String, strTitle As String)
            Me.m_strDocID = strDocID
            Me.m_strTitle = strTitle
        End Sub

        Public ReadOnly Property DocID() As String
            Get
                Return Me.m_strDocID
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return Me.m_strTitle
            End Get
        End Property

        ''' <summary>
        ''' Character position where the section's text starts in the document. It is set after
        ''' construction.
        ''' </summary>
        Public Property Start() As Integer

    End Class
    ''' <summary>
    ''' Payload passed with ReportProgress. Status fills lblStatus and Information fills lblInfo;
    ''' Information defaults to empty, so the label is cleared when no detail is given.
    ''' </summary>
    Private Class ProgressInfo
        Private m_strStatus As String
        Private m_strInfo As String

        Public Sub New(ByVal strStatus As String, Optional strInfo As String = "")
            Me.m_strStatus = strStatus
            Me.m_strInfo = strInfo
        End Sub

        Public ReadOnly Property Status() As String
            Get
                Return Me.m_strStatus
            End Get
        End Property

        Public ReadOnly Property Information() As String
            Get
                Return Me.m_strInfo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result the worker stores in e.Result: a status, the images gathered so far and the message
    ''' to show. RunWorkerCompleted reads it only when the work was not cancelled.
    ''' </summary>
    Private Class PrepareImageResult
        Enum RESULT_STATUS
            OK
            Warn
            Err
        End Enum
        Private m_stat As RESULT_STATUS
        Private m_lstImgInfo As List(Of clsPatStoryCW_BL.LoadImageInfo)
        Private m_strMsg As String = ""

        Public Sub New(ByVal stat As RESULT_STATUS, ByVal lstImgInfo As List(Of clsPatStoryCW_BL.LoadImageInfo), _
                       Optional ByVal strMsg As String = "")
            Me.m_stat = stat
            Me.m_lstImgInfo = lstImgInfo
            Me.m_strMsg = strMsg
        End Sub

        Public ReadOnly Property Status() As RESULT_STATUS
            Get
                Return Me.m_stat
            End Get
        End Property

        Public ReadOnly Property ImageInfoList() As List(Of clsPatStoryCW_BL.LoadImageInfo)
            Get
                Return Me.m_lstImgInfo
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get
                Return Me.m_strMsg
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Image chosen in the selection dialog, together with the section ID it belongs to (such as
    ''' FIGURE or SUMMARYFIG) and its image number. InsertImageSub uses ImageNo to look up the text
    ''' to search for.
    ''' </summary>
    Public Class ImageInfo
        Private m_img As clsPatStory_DocCommon_CW.ImageInfo
        Private m_strDocID As String
        Private m_strImgNo As String

        Public Sub New(ByVal img As clsPatStory_DocCommon_CW.ImageInfo, ByVal strDocID As String, ByVal strImageNo As String)
            Me.m_img = img
            Me.m_strImgNo = strImageNo
            Me.m_strDocID = strDocID
        End Sub

        Public ReadOnly Property Image() As clsPatStory_DocCommon_CW.ImageInfo
            Get
                Return Me.m_img
            End Get
        End Property

        Public ReadOnly Property DocID() As String
            Get
                Return Me.m_strDocID
            End Get
        End Property

        Public ReadOnly Property ImageNo() As String
            Get
                Return Me.m_strImgNo
            End Get
        End Property
    End Class
#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' Word window whose document is read and edited. Its Selection is also used when a paragraph
    ''' is opened for a summary figure.
    ''' </summary>
    Private m_oWin As Microsoft.Office.Interop.Word.Window
    ''' <summary>
    ''' Owner window for error boxes shown before the background work starts, when this form may not
    ''' be on screen.
    ''' </summary>
    Private m_objParent As Object
    Private m_astrImageFiles() As String
    Private m_lstDocTitle As New List(Of DocTitleInfo)
    ''' <summary>
    ''' Maps a section ID to a list of pairs. Each pair's Value is an image number and its Key is
    ''' the text to search for in the document; InsertImageSub finds a pair by Value and searches
    ''' for its Key.
    ''' </summary>
    Private m_dicDocImageNo As New Dictionary(Of String, List(Of KeyValuePair(Of String, String)))
    ''' <summary>
    ''' Guards FormClosing. The form can close only after this flag is set, which CancelWork and
    ''' RunWorkerCompleted do just before calling Close.
    ''' </summary>
    Private m_blnAllowClose As Boolean = False
    ''' <summary>
    ''' Holds the image files written for insertion. It is disposed in FormClosed, after all
    ''' pictures have been added.
    ''' </summary>
    Private m_tmpFld As New clsUtil_CW.TempFolder
    ''' <summary>
    ''' Set to True only on the last step of SetInit. Load checks it.
    ''' </summary>
    Private m_blnReady = False
    ''' <summary>
    ''' Section ranges built in SetInit and reused by InsertImage to locate each section's text.
    ''' </summary>
    Private m_drg As clsPatStoryCW_BL.DocRange
#End Region

    Public ReadOnly Property Ready() As Boolean
        Get
            Return CBool(m_blnReady)
        End Get
    End Property

    ''' <summary>
    ''' SetInit runs here, before the form is shown. An error or a No answer inside it leaves Ready
    ''' false, and Load then closes the form.
    ''' </summary>
    Public Sub New(astrImgFiles() As String, oWin As Microsoft.Office.Interop.Word.Window, objParent As Object)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.m_oWin = oWin
        Me.m_objParent = objParent
        Me.m_astrImageFiles = astrImgFiles
        Me.SetInit()
    End Sub

    ''' <summary>
    ''' If SetInit stopped early, no worker is busy yet, so CancelWork closes the form at once.
    ''' </summary>
    Private Sub dlgInsertImage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Not Me.m_blnReady Then
            Me.CancelWork()
        End If
    End Sub


    ''' <summary>
    ''' Background preparation starts only once the form is visible, so progress reports have labels
    ''' on screen to update.
    ''' </summary>
    Private Sub dlgInsertImage_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        cmdCancel.Enabled = True
        bwPrepareImage.RunWorkerAsync()
        Return
    End Sub

    ''' <summary>
    ''' Blocks every close request, including the title-bar button, until m_blnAllowClose is set.
    ''' The user stops the work through the Cancel button instead.
    ''' </summary>
    Private Sub dlgInsertImage_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not Me.m_blnAllowClose Then e.Cancel = True
        Return
    End Sub


    ''' <summary>
    ''' The pictures were added with SaveWithDocument set, so the document keeps them after these
    ''' files are removed.
    ''' </summary>
    Private Sub dlgInsertImage_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.m_tmpFld IsNot Nothing Then Me.m_tmpFld.Dispose()
        Return
    End Sub

    ''' <summary>
    ''' While a worker runs, CancelWork only requests cancellation. The worker notices the request
    ''' between steps, and the completion handler then closes the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        If Me.cmdCancel.Enabled Then Me.CancelWork()
    End Sub

    ''' <summary>
    ''' Runs off the UI thread. PDFs are rendered first, then the other files one at a time, with
    ''' CancellationPending checked after each step. stat starts as Err, so an early Return without
    ''' a cancel, or an exception, still yields an Err result from Finally.
    ''' </summary>
    Private Sub bwPrepareImage_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwPrepareImage.DoWork
        Dim lstPDF As New List(Of String)
        Dim lstOtherImg As New List(Of String)
        Dim lstImgInfo As New List(Of clsPatStoryCW_BL.LoadImageInfo)
        Dim strMsg As String = ""
        Dim stat As PrepareImageResult.RESULT_STATUS = PrepareImageResult.RESULT_STATUS.Err
        Me.bwPrepareImage.ReportProgress(0, New ProgressInfo("正在准备附图等图像。"))

        Try
            ' Files are split by extension, compared case-insensitively, so a file ending in .PDF
            ' is also sent to Ghostscript.
            For Each strImg As String In Me.m_astrImageFiles
                If LCase(Path.GetExtension(strImg)) = LCase(".pdf") Then
                    lstPDF.Add(strImg)
                Else
                    lstOtherImg.Add(strImg)
                End If
            Next

            ' A Nothing result from GetPDFImageInfo means either a cancel or a Ghostscript
            ' failure, and CancellationPending tells which.
            If lstPDF.Count > 0 Then
                Dim aimg As List(Of clsPatStoryCW_BL.LoadImageInfo) = Me.GetPDFImageInfo(lstPDF)
                If aimg Is Nothing Then
                    If Me.bwPrepareImage.CancellationPending Then
                        e.Cancel = True
                    Else
                        strMsg = "发生了GhostScript错误。"
                    End If
                    ' Return still runs Finally, which stores an Err result carrying the
                    ' Ghostscript message.
                    Return
                Else
                    lstImgInfo.AddRange(aimg)
                End If
            End If

            If Me.bwPrepareImage.CancellationPending Then
                e.Cancel = True
                Return
            End If

            Dim intCnt As Integer = 0
            For Each strImgPath As String In lstOtherImg
                ' Percentage of non-PDF files finished before this one. For example, the third of
                ' four files reports 2 / 4 * 100 = 50.
                Dim intProg As Integer = CInt(intCnt / lstOtherImg.Count * 100)
                Dim strTmp As String = Path.GetFileName(strImgPath)
                Me.bwPrepareImage.ReportProgress(intProg, New ProgressInfo("正在解压缩图像文件。", strTmp))
                Try
                    Select Case LCase(Path.GetExtension(strImgPath))
                        ' Each TIFF frame becomes its own entry. A multi-page file gets display
                        ' names such as path(1) and path(2) plus a page number; a single-page file
                        ' keeps the bare path and an empty page string.
                        Case LCase(".tif"), LCase(".tiff")
                            Using s As New FileStream(strImgPath, FileMode.Open, FileAccess.Read, FileShare.Read)
                                Dim dec As BitmapDecoder = BitmapDecoder.Create(s, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
                                Dim intPageCnt As Integer = dec.Frames.Count
                                Dim blnSinglePage As Boolean = (intPageCnt = 1)
                                For i As Integer = 0 To intPageCnt - 1
                                    Dim strPage As String = ""
                                    Dim bmf As BitmapFrame = dec.Frames(i)
                                    ' The WPF decoder yields BitmapFrame objects, while
                                    ' LoadImageInfo is built here from a System.Drawing Bitmap.
                                    Using img As Bitmap = Me.ConvertBitmapFrameToBitmap(bmf)
                                        Dim strDispName As String
                                        If intPageCnt = 1 Then
                                            strDispName = strImgPath
                                        Else
                                            strPage = (i + 1).ToString()
                                            strDispName = strImgPath & "(" & strPage & ")"
                                        End If
                                        lstImgInfo.Add(New clsPatStoryCW_BL.LoadImageInfo(img, "", strDispName, strPage, blnSinglePage))
                                    End Using
                                Next
                            End Using
                        Case Else
                            ' Other formats are passed by path as one single-page entry.
                            lstImgInfo.Add(New clsPatStoryCW_BL.LoadImageInfo(strImgPath, "", "", "", True))
                    End Select
                Catch ex As Exception
                    lstImgInfo.Add(New clsPatStoryCW_BL.LoadImageInfo(strImgPath, "", "", "", True))
                End Try

                If Me.bwPrepareImage.CancellationPending Then
                    e.Cancel = True
                    Return
                End If
                intCnt += 1
            Next
            If strMsg = "" Then
                stat = PrepareImageResult.RESULT_STATUS.OK
            Else
                stat = PrepareImageResult.RESULT_STATUS.Warn
            End If
        Catch ex As Exception
            clsLog_CW.WriteLog("dlgInsertImage.bwPrepareImage_DoWork", clsLog_CW.ERR_LEVEL.ERR, ex.ToString())
            strMsg = "发生了系统错误。"
        Finally
            e.Result = New PrepareImageResult(stat, lstImgInfo, strMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Raised on the UI thread, so the controls can be updated directly. Every ReportProgress call
    ''' in this form passes a ProgressInfo as UserState.
    ''' </summary>
    Private Sub bwPrepareImage_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwPrepareImage.ProgressChanged
        Dim prog As ProgressInfo = CType(e.UserState, ProgressInfo)
        pgb.Value = e.ProgressPercentage
        lblStatus.Text = prog.Status
        lblInfo.Text = prog.Information
    End Sub

    ''' <summary>
    ''' On success, the selection dialog pairs images with the numbers in m_dicDocImageNo, and the
    ''' chosen images are inserted. Every branch ends by allowing the close and closing the form.
    ''' </summary>
    Private Sub bwPrepareImage_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwPrepareImage.RunWorkerCompleted
        If e.Cancelled Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "停止", "由于取消操作而中止了处理。")
        Else
            Dim rslt As PrepareImageResult = CType(e.Result, PrepareImageResult)
            If rslt.Status = PrepareImageResult.RESULT_STATUS.Err Then
                ' Passing False makes this form the owner of the error box and skips CancelWork,
                ' because the close follows below.
                Me.ShowError(rslt.Message, False)
            Else
                Dim lstImg As List(Of clsPatStoryCW_BL.LoadImageInfo) = rslt.ImageInfoList
                Using dlg As New dlgSelectInsImageFile_CW(lstImg, Me.m_dicDocImageNo)
                    If dlg.ShowDialog(Me) = DialogResult.OK Then
                        Dim imgInsert As List(Of ImageInfo) = dlg.ImageInfoList
                        Me.InsertImage(imgInsert)
                        clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.INF, "完成", "完成图像插入。")
                    End If
                End Using
            End If
        End If
        Me.m_blnAllowClose = True
        Me.Close()
        Return
    End Sub

    ''' <summary>
    ''' Re-encodes the WPF frame as BMP in memory and loads it with GDI+. The MemoryStream is left
    ''' open because GDI+ needs the source stream for the whole life of an image made with
    ''' Image.FromStream.
    ''' </summary>
    Private Function ConvertBitmapFrameToBitmap(ByVal bmf As System.Windows.Media.Imaging.BitmapFrame) As System.Drawing.Bitmap
        Dim bmpEnc As New BmpBitmapEncoder()
        bmpEnc.Frames.Add(bmf)
        Dim ms As New System.IO.MemoryStream()
        bmpEnc.Save(ms)
        Dim img As Image = Image.FromStream(ms)
        Return CType(img, Bitmap)
    End Function

    ''' <summary>
    ''' Renders each PDF in turn and joins their pages into one list. It returns Nothing, never a
    ''' partial list, if any PDF fails or a cancel is requested. Progress runs from 5 to 95: with 4
    ''' PDFs, the third (i = 2) reports 2 / 4 * 90 + 5 = 50.
    ''' </summary>
    Private Function GetPDFImageInfo(lstPDF As List(Of String)) As List(Of clsPatStoryCW_BL.LoadImageInfo)

        Dim lstInfo As List(Of clsPatStoryCW_BL.LoadImageInfo) = New List(Of clsPatStoryCW_BL.LoadImageInfo)
        For i As Integer = 0 To lstPDF.Count - 1
            Dim strPDF As String = lstPDF(i)
            Dim strPDFNM As String = Path.GetFileName(strPDF)
            Dim intProg As Integer = CInt(i / lstPDF.Count * 90 + 5)
            Me.bwPrepareImage.ReportProgress(intProg, New ProgressInfo("正在展开PDF文件的页面图像。", strPDFNM))
            Dim lstImgInfoSub As List(Of clsPatStoryCW_BL.LoadImageInfo) = Me.GetPDFImageInfoSub(strPDF)
            If lstImgInfoSub Is Nothing Then
                Return Nothing
            Else
                lstInfo.AddRange(lstImgInfoSub)
            End If
            If Me.bwPrepareImage.CancellationPending Then Return Nothing
        Next
        Return lstInfo
    End Function

    ''' <summary>
    ''' Renders one PDF to PNG pages with Ghostscript in a private temp folder and returns one
    ''' LoadImageInfo per page. It returns Nothing on a Ghostscript error, a bad output file name, a
    ''' cancel or any exception.
    ''' </summary>
    Private Function GetPDFImageInfoSub(strPDF As String) As List(Of clsPatStoryCW_BL.LoadImageInfo)
        Dim lst As New List(Of clsPatStoryCW_BL.LoadImageInfo)
        Try
            ' iTextSharp is used only to count the pages, and the reader is closed before
            ' Ghostscript runs.
            Dim r As New PdfReader(strPDF)
            Dim intPageCnt As Integer = r.NumberOfPages
            r.Close()
            Using tmp As New clsUtil_CW.TempFolder
                Dim strOutDir As String = tmp.CurrentPath
                Dim strOutFileFmt As String = Path.Combine(strOutDir, "P%03d.png")

                Using t As New clsUtil_CW.TempFile(strPDF, False)
                    ' Pages are rendered in batches of ten. For 23 pages, (23 - 1) \ 10 = 2, so
                    ' three runs cover pages 1-10, 11-20 and 21-23.
                    Dim intLoopCnt As Integer = CInt((intPageCnt - 1) \ 10)
                    For i As Integer = 0 To intLoopCnt
                        Dim intStart As Integer = i * 10 + 1
                        Dim intEnd As Integer = intStart + 10 - 1
                        If intEnd > intPageCnt Then intEnd = intPageCnt
                        ' -dSAFER restricts file operations by the PDF, -dBATCH and -dNOPAUSE make
                        ' Ghostscript exit without prompting, pngalpha writes PNG with
                        ' transparency, and -r400 renders at 400 dpi. The P%03d pattern numbers
                        ' each run's outputs P001, P002 and so on.
                        Dim strOpt As String = "-dSAFER -dBATCH -dNOPAUSE -sDEVICE=pngalpha -r400 " & _
                                               "-dFirstPage={2} -dLastPage={3} -sOutputFile=""{1}"" ""{0}"""
                        Dim strFullArg As String = String.Format(strOpt, t.FileName, strOutFileFmt, intStart.ToString(), intEnd.ToString())
                        Dim psi As New ProcessStartInfo(clsPatStoryCW_BL.GSExePath)
                        psi.Arguments = strFullArg
                        psi.UseShellExecute = False
                        psi.RedirectStandardOutput = True
                        psi.CreateNoWindow = True
                        ' Standard output is read to the end before WaitForExit, so a full pipe
                        ' buffer cannot stall Ghostscript.
                        Dim p As Process = Process.Start(psi)
                        Dim sr As StreamReader = p.StandardOutput
                        Dim strStodErr As String = sr.ReadToEnd()
                        p.WaitForExit()
                        Dim intCode As Integer = p.ExitCode
                        p.Dispose()
                        ' A non-zero exit code aborts the whole PDF. The output is logged, and the
                        ' caller reports a Ghostscript error.
                        If intCode <> 0 Then
                            Dim strMsg As String = "Ghostscript Error" & vbCrLf & strStodErr
                            clsLog_CW.WriteLog("dlgInsertImage.GetPDFImageInfoSub", clsLog_CW.ERR_LEVEL.WAR, strMsg)
                            Return Nothing
                        End If
                        ' Each run restarts its numbering at P001, so its files are renamed at
                        ' once to absolute page numbers before the next run overwrites them. For
                        ' batch i = 2, P003.png becomes 023.png. Renamed files lose the P prefix,
                        ' so later runs do not pick them up again.
                        Dim astr() As String = clsUtil_CW.GetFilesInDir(strOutDir, "P*.png", SearchOption.TopDirectoryOnly)
                        For Each strOutFile As String In astr
                            Dim strOutFileNM As String = Path.GetFileNameWithoutExtension(strOutFile)
                            Dim blnOutputErr As Boolean = False
                            Dim m As Match = Regex.Match("" & strOutFileNM, "P(\d+)$", RegexOptions.IgnoreCase)
                            If m.Success Then
                                Dim strPg As String = m.Groups(1).Value
                                Dim intPg As Integer
                                If Integer.TryParse(strPg, intPg) = False Then
                                    Dim strErrMsg As String = "Ghostscript输出文件名错误" & vbCrLf & strOutFile
                                    clsLog_CW.WriteLog("dlgInsertImage.GetPDFImageInfoSub", clsLog_CW.ERR_LEVEL.WAR, strErrMsg)
                                    Return Nothing
                                Else
                                    Dim intNewPg As Integer = intPg + i * 10
                                    Dim strNewName As String = intNewPg.ToString("000") & ".png"
                                    Dim strNewPath As String = Path.Combine(Path.GetDirectoryName(strOutFile), strNewName)
                                    ' Any file already at the target name is removed first so that
                                    ' File.Move does not fail.
                                    clsUtil_CW.DeleteFile(strNewPath, True)
                                    File.Move(strOutFile, strNewPath)
                                End If
                            End If
                        Next
                    Next
                End Using

                If Me.bwPrepareImage.CancellationPending Then Return Nothing

                ' All pages now sit in the folder under three-digit names, and each name is parsed
                ' back into its page number.
                Dim astrOutFile As String() = clsUtil_CW.GetFilesInDir(strOutDir, "*.png", SearchOption.TopDirectoryOnly)
                Dim strPDFName As String = Path.GetFileName(strPDF)

                For i As Integer = 0 To astrOutFile.Length - 1
                    Dim strOutFile As String = astrOutFile(i)
                    ' Progress is recomputed per page within this PDF and again spans 5 to 95.
                    Dim intProg As Integer = CInt(i / astrOutFile.Length * 90 + 5)
                    Dim strStep As String = String.Format("（{0} / {1}）", (i + 1).ToString(), astrOutFile.Length)
                    Me.bwPrepareImage.ReportProgress(intProg, New ProgressInfo("正在展开PDF文件的页面图像。" & strStep, strPDFName))
                    Dim strPg As String = Path.GetFileNameWithoutExtension(strOutFile)
                    Dim intPg As Integer
                    If Integer.TryParse(strPg, intPg) = False Then
                        Dim strErrMsg As String = "Ghostscript输出文件名错误" & vbCrLf & strOutFile
                        clsLog_CW.WriteLog("dlgInsertImage.GetPDFImageInfoSub", clsLog_CW.ERR_LEVEL.WAR, strErrMsg)
                        Return Nothing
                    Else
                        ' The display name is path(page), and False marks the entry as part of a
                        ' multi-page source.
                        lst.Add(New clsPatStoryCW_BL.LoadImageInfo(strOutFile, "", strPDF & "(" & intPg.ToString() & ")", intPg, False))
                    End If
                    If Me.bwPrepareImage.CancellationPending Then Return Nothing
                Next
            End Using
            Return lst
        Catch ex As Exception
            ' An exception, including one from an unreadable PDF, is treated by the caller like a
            ' Ghostscript failure.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 画面の初期セットを行う
    ''' </summary>
    Private Sub SetInit()
        ' Collects the sections and image numbers that the dialog needs. Every early exit leaves
        ' m_blnReady False, which makes Load close the form.
        tip.SetToolTip(cmdCancel, "停止处理")
        Dim doc As Microsoft.Office.Interop.Word.Document = Me.m_oWin.Document
        ' Documents with fields the add-in cannot interpret are refused before anything else;
        ' ShowError also calls CancelWork here.
        If clsPatStoryCW_BL.ExistUnavailableFields(doc) Then
            Me.ShowError("包含有在插件侧无法识别的字段信息。", True)
            Exit Sub
        End If
        Dim strSpec As String = ""
        Dim strClaim As String = ""
        Dim strFigure As String = ""
        Me.m_drg = New clsPatStoryCW_BL.DocRange(Me.m_oWin, False)
        Dim lstAllRng As List(Of clsPatStoryCW_BL.ItemRangeInfo) = Me.m_drg.ALLDocRng
        ' Only sections with non-empty text are recorded. If a section ID occurs more than once,
        ' strSpec, strClaim or strFigure keeps the text of the last one.
        For Each ri As clsPatStoryCW_BL.ItemRangeInfo In lstAllRng
            Dim strTitle As String = ""
            Dim strDocID As String = ""
            Dim intStart As Integer = 0
            Select Case ri.ID
                Case "SPECIFICATION"
                    strSpec = ri.TextRange.Text
                    If strSpec <> "" Then
                        strDocID = ri.ItemName
                        intStart = ri.TextRange.Start
                        strTitle = "SPECIFICATION"
                    End If
                Case "CLAIM"
                    strClaim = ri.TextRange.Text
                    If strClaim <> "" Then
                        strDocID = ri.ItemName
                        intStart = ri.TextRange.Start
                        strTitle = "CLAIM"
                    End If
                Case "FIGURE"
                    strFigure = ri.TextRange.Text
                    strDocID = ri.ItemName
                    If strFigure <> "" Then
                        intStart = ri.TextRange.Start
                        strTitle = "FIGURE"
                    End If
            End Select
            If strTitle.Length > 0 Then
                Dim info As New DocTitleInfo(strTitle, strDocID)
                info.Start = intStart
                Me.m_lstDocTitle.Add(info)
            End If
        Next

        ' Each call searches one section's text with a pattern and stores what it finds in
        ' m_dicDocImageNo under the section ID. The figure pattern accepts an optional bracket, a
        ' number in Arabic or Chinese numerals and a trailing suffix. The other two patterns
        ' require the label to start right after a line break.
        clsPatStoryCW_BL.SampleImageNo("FIGURE", strFigure, "【*图\s*[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*】*", Me.m_dicDocImageNo)
        clsPatStoryCW_BL.SampleImageNo("CLAIM", strClaim, "[\n\r]\s*【*([表化数]|公式)\s*[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*\s*[】\.．・;；:：…]*\s*", Me.m_dicDocImageNo)
        clsPatStoryCW_BL.SampleImageNo("SPECIFICATION", strSpec, "[\n\r]\s*【*([表化数]|公式)\s*[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*\s*[】\.．・;；:：…]*\s*", Me.m_dicDocImageNo)

        ' Image numbers exist if any section's list is non-empty. If there are none, the user may
        ' still go on and insert only a summary figure.
        Dim blnExist As Boolean = False
        For Each k As String In Me.m_dicDocImageNo.Keys
            Dim lst As List(Of KeyValuePair(Of String, String)) = Me.m_dicDocImageNo(k)
            If lst.Count > 0 Then
                blnExist = True
                Exit For
            End If
        Next
        If Not blnExist Then
            Dim ans As DialogResult = _
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.QUERY_YN, "确认", _
                     "在目标Word文档中不存在附图编号。" & vbCrLf & _
                     "继续吗？（继续的话，可以只插入摘要附图。）")
            If ans = DialogResult.No Then
                Exit Sub
            End If
        End If

        ' 明確を期すために、Dictionaryの最後に追加する。
        Dim lstSumI As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
        ' A single blank pair gives the summary figure one selectable item. InsertImageSub never
        ' searches for this pair, because it handles SUMMARYFIG separately.
        lstSumI.Add(New KeyValuePair(Of String, String)(" ", " "))
        Me.m_dicDocImageNo.Add("SUMMARYFIG", lstSumI)

        Me.pgb.Value = 0
        Me.lblStatus.Text = ""
        Me.lblStatus.Text = ""

        Me.m_blnReady = True
        Return
    End Sub

    ''' <summary>
    ''' Before the worker starts, this dialog may not be on screen, so the parent owns the box and
    ''' CancelWork closes this form. Afterwards this form owns the box, and the caller closes it.
    ''' </summary>
    Private Sub ShowError(ByVal strMsg As String, Optional ByVal blnBeforeBgWork As Boolean = True)
        Dim oParent As Object
        If blnBeforeBgWork Then
            oParent = Me.m_objParent
        Else
            oParent = Me
        End If
        MessageBox.Show(CType(oParent, System.Windows.Forms.IWin32Window), String.Format(ERR_DISP_FMT, strMsg), "Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        If blnBeforeBgWork Then Me.CancelWork()
    End Sub


    ''' <summary>
    ''' Requests cancellation from whichever worker is running, so a running worker is stopped
    ''' cooperatively rather than by closing the form. Only when no worker is busy does it close the
    ''' form directly.
    ''' </summary>
    Private Sub CancelWork()
        If Me.bwPrepareImage.IsBusy Then
            Me.bwPrepareImage.CancelAsync()
        ElseIf Me.bw2.IsBusy Then
            Me.bw2.CancelAsync()
        Else
            Me.m_blnAllowClose = True
            Me.Close()
        End If
        Return
    End Sub

    ''' <summary>
    ''' Inserts each chosen image, ordered by section ID, inside one custom undo record, so a single
    ''' Undo removes them all. When a summary figure is among the images, its heading range must be
    ''' found first; if it is not found, nothing is inserted.
    ''' </summary>
    Private Sub InsertImage(lstImgInfo As List(Of ImageInfo))
        ' OrderBy is evaluated lazily when the loop below runs, and it keeps the dialog's order
        ' among images of the same section.
        Dim lstsort = lstImgInfo.OrderBy(Function(c) c.DocID)
        Dim blnExist As Boolean = False
        Dim intFind As Integer = lstImgInfo.FindIndex(Function(x) x.DocID = "SUMMARYFIG")
        If intFind > -1 Then
            Dim drg As New clsPatStoryCW_BL.DocRange(Me.m_oWin, False)
            Dim lstAllRng As List(Of clsPatStoryCW_BL.ItemRangeInfo) = drg.ALLDocRng
            Dim tcSumInsPnt As Microsoft.Office.Interop.Word.Range = Nothing
            For Each ri As clsPatStoryCW_BL.ItemRangeInfo In lstAllRng
                ' tcSumInsPnt starts as the first section's name range. The loop also records
                ' whether a SUMMARYFIG section already exists, and blnExist decides below whether
                ' a new paragraph is opened for the summary image.
                If tcSumInsPnt Is Nothing Then
                    tcSumInsPnt = ri.NameRange.Duplicate
                End If
                If ri.ID = "SUMMARYFIG" Then
                    blnExist = True
                End If
            Next
            ' The first lookup is given the first section's name range. If it yields Nothing, a
            ' second call is made without that range, and Nothing again ends the insertion before
            ' any change is made.
            tcSumInsPnt = Me.m_drg.GetDocRange("SUMMARYFIG", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, True, False, _
                                               clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, tcSumInsPnt)
            If tcSumInsPnt Is Nothing Then
                tcSumInsPnt = Me.m_drg.GetDocRange("SUMMARYFIG", clsPatStoryCW_BL.ItemRangeInfo.RANGE_TYPE.Name, False, False, _
                                                   clsPatStory_DocCommon_CW.TOKU_JITSU_TYPE.None, Nothing)
                If tcSumInsPnt Is Nothing Then Return
            End If
        End If
        With Globals.ThisAddIn_CW.Application.UndoRecord
            .StartCustomRecord("InsertImage")
            Try
                ' Each image goes to the first section whose ID equals its DocID. An image with no
                ' such section is skipped.
                Dim lstAllRng As List(Of clsPatStoryCW_BL.ItemRangeInfo) = Me.m_drg.ALLDocRng
                For Each img As ImageInfo In lstsort
                    For Each ri As clsPatStoryCW_BL.ItemRangeInfo In lstAllRng
                        If ri.ID = img.DocID Then
                            Dim rng As Microsoft.Office.Interop.Word.Range = ri.TextRange.Duplicate
                            ' When no summary section exists, a new paragraph is added after the
                            ' section text. It is selected so its formatting can be cleared
                            ' through the Selection, then collapsed to its start as the insertion
                            ' point.
                            If ri.ID = "SUMMARYFIG" AndAlso blnExist = False Then
                                rng.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
                                rng.InsertParagraphAfter()
                                rng.Move(Microsoft.Office.Interop.Word.WdUnits.wdParagraph)
                                Dim intStrt As Integer = rng.Start
                                rng.Select()
                                Dim s As Microsoft.Office.Interop.Word.Selection
                                s = Me.m_oWin.Selection
                                s = Me.m_oWin.Selection
                                s.ClearFormatting()
                                rng = s.Range
                                rng.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseStart)
                            End If
                            Me.InsertImageSub(img, rng)
                            Exit For
                        End If
                    Next
                Next
            Finally
                ' EndCustomRecord runs even if an insertion throws, so Word's undo record is
                ' always closed.
                .EndCustomRecord()
            End Try
        End With
        Return
    End Sub

    ''' <summary>
    ''' For a numbered image, finds the paragraph holding its number inside the section text and
    ''' inserts the image there. Summary figures go straight to InsertImageSub2 at the given range.
    ''' Figure images are placed before the number, and all others after it.
    ''' </summary>
    Private Sub InsertImageSub(inf As ImageInfo, rngText As Microsoft.Office.Interop.Word.Range)
        Dim strDocID As String = inf.DocID
        Dim strImageNo As String = inf.ImageNo
        If strDocID = "SUMMARYFIG" Then
            Me.InsertImageSub2(inf, rngText, False)
        Else
            Dim blnFront As Boolean = False
            Dim strPrefix As String = ""
            If strDocID = "FIGURE" Then
                blnFront = True
            Else
                ' ^p is Word's Find code for a paragraph mark, so for claim and specification
                ' numbers only a match that starts a new paragraph counts.
                strPrefix = "^p"
            End If

            Dim intStart As Integer = rngText.Start
            Dim intEnd As Integer = rngText.End
            Dim rngFind As Microsoft.Office.Interop.Word.Range = rngText.Duplicate
            ' The search range is widened by one character, backwards, or forwards when the
            ' section starts at position 0, so a paragraph mark just before the section's first
            ' line can be matched.
            If intStart = 0 Then
                rngFind.SetRange(intStart, intEnd + 1)
            Else
                rngFind.SetRange(intStart - 1, intEnd)
            End If
            Dim fnd As Microsoft.Office.Interop.Word.Find = rngFind.Find
            fnd.Forward = True
            Dim lstSS As List(Of KeyValuePair(Of String, String)) = Me.m_dicDocImageNo(strDocID)
            ' If no pair has this image number, List.Find returns an empty pair whose Key is
            ' Nothing. The "" & prefix turns that into an empty search, and nothing is inserted.
            Dim kvp As KeyValuePair(Of String, String) = lstSS.Find(Function(x) x.Value = strImageNo)
            ' Only one leading whitespace character is removed, such as a line break at the front
            ' of the stored match.
            Dim strSearch As String = Regex.Replace("" & kvp.Key, "^\s", "")
            If strSearch <> "" Then
                fnd.Text = strPrefix & strSearch
                Dim sdicRng As SortedDictionary(Of Integer, Microsoft.Office.Interop.Word.Range) = _
                    New SortedDictionary(Of Integer, Microsoft.Office.Interop.Word.Range)
                ' Each Execute moves rngFind onto the next hit, and a hit that starts past the
                ' section end stops the loop. Candidates are kept in a SortedDictionary so that
                ' the smallest key wins below.
                Do While fnd.Execute
                    If (rngFind.Start > intEnd) Then Exit Do
                    ' A search text that still holds a line break cannot be tested paragraph by
                    ' paragraph, so the earliest hit is kept under key 0.
                    If Regex.IsMatch("" & strSearch, "[\r\n]") Then
                        If sdicRng.ContainsKey(0) Then
                            If (sdicRng(0).Start <= rngFind.Start) Then
                                ' 今回のレンジの方が後方にある場合は何もせず、次の候補探し
                            Else
                                sdicRng.Remove(0)
                                sdicRng.Add(0, rngFind.Duplicate)
                            End If
                        Else
                            sdicRng.Add(0, rngFind.Duplicate)
                        End If
                    Else
                        ' Otherwise, each paragraph of the hit that begins with the search text
                        ' becomes a candidate keyed by its length, keeping the earliest one for
                        ' each length. If the matching paragraphs are 12 and 48 characters long,
                        ' the 12-character one is chosen.
                        For Each p As Microsoft.Office.Interop.Word.Paragraph In rngFind.Paragraphs
                            Dim strLine As String = p.Range.Text
                            Dim mcltn As MatchCollection = Regex.Matches("" & strLine, "^\s*" & (Regex.Escape(strSearch)))
                            If mcltn.Count > 0 Then
                                If sdicRng.ContainsKey(strLine.Length) Then
                                    If (sdicRng(strLine.Length).Start <= rngFind.Start) Then
                                        ' 今回のレンジの方が後方にある場合は何もせず、次の候補探し
                                    Else
                                        sdicRng.Remove(strLine.Length)
                                        sdicRng.Add(strLine.Length, p.Range)
                                    End If
                                Else
                                    sdicRng.Add(strLine.Length, p.Range)
                                End If
                            End If
                        Next
                    End If
                Loop
                ' Only the first key, which is the smallest, is used, so each image is inserted at
                ' most once.
                For Each k As Integer In sdicRng.Keys
                    Dim rngFunc As Microsoft.Office.Interop.Word.Range = sdicRng(k)
                    Me.InsertImageSub2(inf, rngFunc, blnFront)
                    Exit For
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens an empty paragraph before rngNo (when blnFront) or after it, then saves the image to
    ''' the temporary folder. The image is added there as an embedded inline picture with single
    ''' line spacing.
    ''' </summary>
    Private Sub InsertImageSub2(inf As ImageInfo, rngNo As Microsoft.Office.Interop.Word.Range, blnFront As Boolean)
        Dim rngInsPnt As Microsoft.Office.Interop.Word.Range = rngNo.Duplicate
        If blnFront Then
            ' The range is collapsed to its start, a paragraph mark is added, and the range steps
            ' back one paragraph, so it sits in the new empty paragraph ahead of the number.
            rngInsPnt.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseStart)
            rngInsPnt.InsertParagraphAfter()
            rngInsPnt.Move(Microsoft.Office.Interop.Word.WdUnits.wdParagraph, -1)
        Else
            rngInsPnt.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
            rngInsPnt.InsertParagraphAfter()
        End If
        Dim imgInf As clsPatStory_DocCommon_CW.ImageInfo = inf.Image
        ' The file reuses the base name of the image's temporary file. Grayscale images are
        ' written as JPEG and all others as PNG.
        Dim strImgNoNew As String = Path.GetFileNameWithoutExtension(imgInf.TempFile.FileName)
        Dim strNewFileExt As String = ".png"
        Dim oImgFmt As System.Drawing.Imaging.ImageFormat = Imaging.ImageFormat.Png
        If imgInf.FormatType = clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.GrayScale Then
            strNewFileExt = ".jpg"
            oImgFmt = Imaging.ImageFormat.Jpeg
        End If
        Dim strInsFilePath As String = Path.Combine(Me.m_tmpFld.CurrentPath, strImgNoNew & strNewFileExt)
        Using img As Bitmap = imgInf.GetDocumentImage()
            If imgInf.FormatType = clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.GrayScale Then
                ' 灰度不使用1位深度，不然图片带上颜色跟黑色色块（四个顶角）
                Using s = clsPatStory_Common_CW_BL.ConvImageToGrayScale(img, clsPatStory_Common_CW_BL.IMAGE_DEFAULT_LEVEL_GRAYSCALE, CInt(img.HorizontalResolution), CInt(img.VerticalResolution))
                    Using fs As New FileStream(strInsFilePath, FileMode.Create)
                        s.WriteTo(fs)
                    End Using
                End Using
            Else
                img.Save(strInsFilePath, oImgFmt)
            End If
        End Using
        ' In the after case, the range still sits at the end of the number's paragraph, so moving
        ' one paragraph puts it in the paragraph just added.
        If Not blnFront Then
            rngInsPnt.Move(Microsoft.Office.Interop.Word.WdUnits.wdParagraph)
        End If
        ' LinkToFile False and SaveWithDocument True embed the picture, so the document does not
        ' depend on the temporary file.
        rngInsPnt.InlineShapes.AddPicture(strInsFilePath, False, True)
        rngInsPnt.ParagraphFormat.LineSpacingRule = Microsoft.Office.Interop.Word.WdLineSpacing.wdLineSpaceSingle
        ' The number is coloured blue only when its text is longer than one character, so a
        ' collapsed or one-character range is not marked.
        If rngNo.Text IsNot Nothing Then
            If rngNo.Text.Length > 1 Then
                clsPatStoryCW_BL.SetPasteRangeCond(rngNo, Microsoft.Office.Interop.Word.WdColorIndex.wdBlue)
            End If
        End If
    End Sub
End Class

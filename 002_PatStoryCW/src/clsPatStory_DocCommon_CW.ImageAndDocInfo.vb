' Holds the nested data types for a document: image details with change detection, rotation and
' figure sign areas; a wrapper that ties a numbered image to a document; sampled words and their
' source texts; document body text with an undo/redo history; and sign table rows with duplicate
' detection. ImageInfo compares itself with another instance field by field, and DocDataImage
' passes its comparisons and disposal on to the ImageInfo it holds. DocInfo.SetUndoBuffer
' normalises incoming HTML before it decides whether to update the current history entry or append
' a new one. Undo and Redo only move an index through that list, and each change raises
' UndoBufferUpdate.
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class clsPatStory_DocCommon_CW

    ''' <summary>
    ''' 画像情報
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ImageInfo
        Implements IDisposable

        ''' <summary>
        ''' Returns True as soon as any compared part differs, and False only when the temp file,
        ''' the figure sign areas (as an unordered collection), the text, both angles and
        ''' AllowCheckSign all match. A Nothing argument counts as modified.
        ''' </summary>
        Public Function IsModified(ByVal img As ImageInfo) As Boolean

            If img Is Nothing Then
                Return True
            End If

            Dim tmp As clsUtil_CW.TempFile = img.TempFile
            ' Xor is True when exactly one side has a temp file. That means only one side has an
            ' image, so the two differ without any further check.
            If (m_tmpOrgFile Is Nothing) Xor (tmp Is Nothing) Then
                Return True
            End If
            ' Reaching this point with tmp set means m_tmpOrgFile is also set, because the Xor
            ' check above has already passed, so Equals cannot be called on Nothing here.
            If tmp Is Nothing = False Then
                If m_tmpOrgFile.Equals(tmp) = False Then
                    Return True
                End If
            End If

            If img.FigureSignAreaList.Count <> m_lstFigureSignAreas.Count Then
                Return True
            End If
            ' Areas are matched as a multiset. Each match is removed from the copy, so two
            ' identical areas on one side need two identical areas on the other side.
            Dim lstTemp As New List(Of clsPatStory_Common_CW_BL.FigureSignAreas) '二重比較を防ぐために使用する
            lstTemp.AddRange(img.FigureSignAreaList)
            For Each area In m_lstFigureSignAreas
                ' The match is by member values through IsSameFigureSignAreas, not by reference,
                ' so separately built but equal areas count as unchanged.
                Dim areaExist As clsPatStory_Common_CW_BL.FigureSignAreas = lstTemp.Find(Function(x) IsSameFigureSignAreas(x, area))
                If areaExist Is Nothing Then
                    Return True
                End If
                lstTemp.Remove(areaExist)
            Next
            If lstTemp.Count > 0 Then
                Return False
            End If

            If img.Text <> m_strText OrElse img.DisplayAngle <> m_angDisplay OrElse img.DocumentAngle <> m_angDoc OrElse img.AllowCheckSign <> m_blnAllowCheckSign Then
                Return True
            End If

            Return False
        End Function
        ''' <summary>
        ''' Two areas are the same when every listed scalar member is equal and their rectangle
        ''' lists hold the same rectangles with the same multiplicity, in any order.
        ''' </summary>
        Private Function IsSameFigureSignAreas(ByVal ars1 As clsPatStory_Common_CW_BL.FigureSignAreas, ByVal ars2 As clsPatStory_Common_CW_BL.FigureSignAreas) As Boolean
            If ars1.Sign <> ars2.Sign OrElse ars1.Exponent <> ars2.Exponent OrElse ars1.Unit <> ars2.Unit OrElse ars1.KeyWord <> ars2.KeyWord OrElse ars1.ExceptWord <> ars2.ExceptWord OrElse ars1.SameParaOnCol <> ars2.SameParaOnCol OrElse ars1.SameParaOnRow <> ars2.SameParaOnRow OrElse ars1.TargetIndex <> ars2.TargetIndex Then '比較メンバーが変更候補
                Return False
            End If

            Dim lstRec1 As List(Of Rectangle) = ars1.SignAreaList
            Dim lstRec2 As List(Of Rectangle) = ars2.SignAreaList
            If lstRec1.Count <> lstRec2.Count Then
                Return False
            End If
            ' Rectangle is a value type, so Remove drops the first rectangle with equal
            ' coordinates. Example: {A,A,B} against {A,B,B} has equal counts, but removing A, A, B
            ' from the copy {A,B,B} leaves {B}, so the result is False.
            Dim lstTmp As New List(Of Rectangle)
            lstTmp.AddRange(lstRec2)
            For Each a1 In lstRec1
                lstTmp.Remove(a1)
            Next
            If lstTmp.Count > 0 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns a new Bitmap loaded from the current image file and rotated to the document
        ''' angle. It returns Nothing when the original temp file is missing or when loading or
        ''' rotating throws. A missing m_tmpOrgFile also ends in Nothing, because the resulting
        ''' exception is caught.
        ''' </summary>
        Public Function GetDocumentImage() As Bitmap
            Dim bmp As Bitmap = Nothing

            Try
                If m_tmpOrgFile.ExistTempFile Then
                    bmp = New Bitmap(m_tmpCurImg.FileName)
                    clsPatStory_Common_CW_BL.RotateImage(bmp, clsPatStory_Common_CW_BL.AngleToRotationFrom0(m_angDoc))
                End If
                Return bmp
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Each GetDisplayImage overload fills in the defaults of the three-argument overload: no
        ''' highlight colour, no table-number highlighting and no rectangles. Any exception becomes
        ''' a Nothing result.
        ''' </summary>
        Public Function GetDisplayImage(ByVal htc As clsPatStory_Common_CW_BL.HilightTextColor) As Bitmap
            Try
                Return GetDisplayImage(htc, False, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function GetDisplayImage(ByVal arec() As Rectangle) As Bitmap
            Try
                Return GetDisplayImage(Nothing, False, arec)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function GetDisplayImage(ByVal blnHilightTableNum As Boolean) As Bitmap
            Try
                Return GetDisplayImage(Nothing, blnHilightTableNum, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Function GetDisplayImage() As Bitmap
            Try
                Return GetDisplayImage(Nothing, False, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Assigns through the properties, not the fields, so any logic in the DisplayAngle and
        ''' DocumentAngle setters runs on rotation.
        ''' </summary>
        Public Sub RotateDisplayAngle(ByVal rot As clsPatStory_Common_CW_BL.IMAGE_ROTATION)
            DisplayAngle = clsPatStory_Common_CW_BL.GetRotatedAngle(DisplayAngle, rot)
        End Sub
        Public Sub RotateDocumentAngle(ByVal rot As clsPatStory_Common_CW_BL.IMAGE_ROTATION)
            DocumentAngle = clsPatStory_Common_CW_BL.GetRotatedAngle(DocumentAngle, rot)
        End Sub

        ''' <summary>
        ''' Adds sign rectangles under strSign and returns the area that received them. First each
        ''' rectangle is clipped to the image bounds. Then overlapping rectangles are taken out of
        ''' the existing areas, and any area left empty is dropped. Finally the rectangles are
        ''' merged into an area with the same sign, or added as a new area.
        ''' </summary>
        Public Function AddSignAreas(ByVal strSign As String, ByVal blnMarge As Boolean, ByVal ParamArray arecSignArea() As Rectangle) As clsPatStory_Common_CW_BL.FigureSignAreas
            Dim lstExist As New List(Of clsPatStory_Common_CW_BL.FigureSignAreas)
            Dim area As clsPatStory_Common_CW_BL.FigureSignAreas = Nothing

            ' The image rectangle starts at the origin. Example: with a 100x100 image,
            ' (90,90,20,20) is clipped to (90,90,10,10), and (200,0,10,10) does not intersect at
            ' all, so it is discarded.
            Dim recImg As New Rectangle(New Point(0, 0), m_sizImage)
            Dim lstRec As New List(Of Rectangle)
            For Each rec As Rectangle In arecSignArea
                Dim recIntersect As Rectangle = Rectangle.Intersect(rec, recImg)
                If recIntersect.IsEmpty = False Then
                    lstRec.Add(recIntersect)
                End If
            Next
            ' From here on only the clipped rectangles are used. If every rectangle fell outside
            ' the image, the array is empty, but a new area is still created (or the merge adds
            ' nothing).
            arecSignArea = lstRec.ToArray

            For Each areaExist In m_lstFigureSignAreas
                For Each rec As Rectangle In arecSignArea
                    lstRec.Add(rec)
                    ' A new rectangle replaces any old rectangle that
                    ' clsUtil_CW.IsIntersectRectangle reports as overlapping it with the 0.7
                    ' argument, whichever sign the old rectangle belonged to.
                    Dim lstIntersect As List(Of Rectangle) = areaExist.SignAreaList.FindAll(Function(x) clsUtil_CW.IsIntersectRectangle(x, rec, 0.7))
                    For Each rec2 As Rectangle In lstIntersect
                        areaExist.SignAreaList.Remove(rec2)
                    Next
                Next
                ' Emptied areas are only collected here and removed after the loop, because
                ' removing items from m_lstFigureSignAreas while For Each walks over it would
                ' throw.
                If areaExist.SignAreaList.Count = 0 Then
                    lstExist.Add(areaExist)
                End If
            Next
            For Each areaRemove As clsPatStory_Common_CW_BL.FigureSignAreas In lstExist
                m_lstFigureSignAreas.Remove(areaRemove)
            Next

            ' With blnMarge, the first area whose Sign equals strSign receives the rectangles.
            ' Without it, a second area with the same sign can exist alongside the first.
            If blnMarge Then
                area = m_lstFigureSignAreas.Find(Function(x) x.Sign = strSign)
            End If

            If area Is Nothing Then
                area = New clsPatStory_Common_CW_BL.FigureSignAreas(strSign, arecSignArea)
                m_lstFigureSignAreas.Add(area)
            Else
                area.SignAreaList.AddRange(arecSignArea)
            End If


            Return area
        End Function


        ''' <summary>
        ''' Selects the image format conversion. Auto is the default when the file-path SetInit
        ''' overload is used.
        ''' </summary>
        Public Enum IMAGE_FORMAT_TYPE
            Auto
            Binary
            GrayScale
            Original
        End Enum

        '   シリアル化が必要なときは、以下セット・ゲットをIFにしてシリアル化を修正する
        '■―――――――――――――――――――――――――――――――――――――――――――――■

        Private Sub SetInit( _
            ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, _
            Optional ByVal strFile As String = "", _
            Optional ByVal fmt As IMAGE_FORMAT_TYPE = IMAGE_FORMAT_TYPE.Auto, _
            Optional ByVal intCutOffPercent As Integer = 70, _
            Optional ByVal blnConvImageFormat As Boolean = True _
            )

            ' The temp file stays Nothing when the path is empty or the file does not exist, so
            ' the instance is set up without an image instead of failing.
            Dim tmpFile As clsUtil_CW.TempFile = Nothing

            If strFile <> "" AndAlso File.Exists(strFile) Then
                tmpFile = New clsUtil_CW.TempFile(strFile, False)
            End If

            SetInit(imgType, tmpFile, fmt, intCutOffPercent, blnConvImageFormat)
        End Sub

        Private Sub SetInit( _
            ByVal imgType As clsPatStory_Common_CW_BL.IMAGE_TYPE, _
            ByVal tmpFile As clsUtil_CW.TempFile, _
            ByVal fmt As IMAGE_FORMAT_TYPE, _
            Optional ByVal intCutOffPercent As Integer = 70, _
            Optional ByVal blnConvImageFormat As Boolean = True _
            )
            ' The format settings are stored before TempFile is assigned, so any logic in the
            ' TempFile setter already sees them.
            m_blnConvImageFormat = blnConvImageFormat
            m_imgType = imgType
            m_fmtType = fmt
            m_intCutOff = intCutOffPercent

            Me.TempFile = tmpFile
        End Sub

        ''' <summary>
        ''' Guards against Nothing, so callers can pass an unset temp file without checking it
        ''' first.
        ''' </summary>
        Private Sub DisposeTempFile(ByVal tmpFile As clsUtil_CW.TempFile)
            If tmpFile Is Nothing = False Then
                tmpFile.Dispose()
            End If
        End Sub

        '■―――――――――――――――――――――――――――――――――――――――――――――■
        'デストラクタ

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Passes disposing=True and suppresses finalisation, since the managed resources have
            ' now been released explicitly.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' 文書データの画像情報
    ''' </summary>
    Public Class DocDataImage
        Implements IDisposable

        ''' <summary>
        ''' DocID and ID keep these initial values ("" and 0) when the constructor that takes only a
        ''' number and an image is used.
        ''' </summary>
        Private m_strDoc As String = ""
        Private m_intID As Integer = 0
        Private m_strNo As String
        Private m_img As clsPatStory_DocCommon_CW.ImageInfo
        Private m_blnDisposed As Boolean = False

        Public Sub New(ByVal strDoc As String, ByVal intID As Integer, ByVal strNo As String, ByVal img As ImageInfo)
            SetInit(strDoc, intID, strNo, img)
        End Sub
        Public Sub New(ByVal strNo As String, ByVal img As ImageInfo)
            ' Field initialisers run before the constructor body, so m_strDoc and m_intID are
            ' still "" and 0 here. Passing them in just keeps those defaults.
            SetInit(m_strDoc, m_intID, strNo, img)
        End Sub

        ''' <summary>
        ''' The wrapped ImageInfo is disposed along with this object, and the flag makes a second
        ''' call do nothing. Replacing Image through its setter does not dispose the previous
        ''' ImageInfo.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not m_blnDisposed Then
                If disposing Then
                    If m_img Is Nothing = False Then
                        m_img.Dispose()
                    End If
                End If

                m_blnDisposed = True
            End If
        End Sub

        ''' <summary>
        ''' ID取得
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public ReadOnly Property ID() As Integer
            Get
                Return m_intID
            End Get
        End Property
        ''' <summary>
        ''' 文章ID取得
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public ReadOnly Property DocID() As String
            Get
                Return m_strDoc
            End Get
        End Property

        ''' <summary>
        ''' Noの取得･設定
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ImageNo() As String
            Get
                Return m_strNo
            End Get
            Set(ByVal value As String)
                m_strNo = value
            End Set
        End Property

        ''' <summary>
        ''' 画像情報
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Image() As ImageInfo
            Get
                Return m_img
            End Get
            Set(ByVal value As ImageInfo)
                m_img = value
            End Set
        End Property
        ''' <summary>
        ''' 画像の有無を取得
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ExistImage() As Boolean
            Get
                ' False when no ImageInfo is attached, as well as when the attached one reports
                ' that it has no image.
                Return (m_img Is Nothing = False AndAlso m_img.ExistImage)
            End Get
        End Property

        Public Function Copy(Optional ByVal blnShareTempInstance As Boolean = False) As DocDataImage
            ' Requires an attached Image, because Copy is called on it directly. The document, ID
            ' and number carry over unchanged.
            Dim docimg As New DocDataImage(m_strDoc, m_intID, m_strNo, Me.Image.Copy(blnShareTempInstance))

            Return docimg
        End Function

        Public Function EqualNo(ByVal strNo As String) As Boolean
            ' Uses VB string equality, so Nothing and "" count as equal numbers.
            Return strNo = m_strNo
        End Function

        ''' <summary>
        ''' 番号（表示用）
        ''' </summary>
        Public ReadOnly Property Idx() As String
            Get
                Return m_strNo
            End Get
        End Property

        ''' <summary>
        ''' 番号の並び順のキー
        ''' </summary>
        Public ReadOnly Property Key() As clsPatStory_Common_CW_BL.SignNumSortKey
            Get
                ' Builds a new sort key from the number on each read, so sorting by Key follows
                ' the SignNumSortKey ordering, not plain string order.
                Return New clsPatStory_Common_CW_BL.SignNumSortKey(m_strNo)
            End Get
        End Property

        ''' <summary>
        ''' Only the images are compared; ImageNo, ID and DocID are ignored. When this side has no
        ''' image, the result is True only if the other side has one.
        ''' </summary>
        Public Function IsModified(ByVal docImg As DocDataImage) As Boolean
            If docImg Is Nothing Then
                Return True
            ElseIf m_img Is Nothing Then
                Return docImg.Image Is Nothing = False
            Else
                Return m_img.IsModified(docImg.Image)
            End If
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private Sub SetInit(ByVal strDoc As String, ByVal intID As Integer, ByVal strNo As String, ByVal img As ImageInfo)

            '●2015.8.19.文章単体登録で差分画像情報が登録できない不具合
            m_strDoc = strDoc
            m_intID = intID
            m_strNo = strNo
            m_img = img

        End Sub

    End Class

    ''' <summary>
    ''' サイン利用の単語
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SampledWord
        Private m_strWord As String
        ''' <summary>
        ''' Wordを参照します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property

        Private m_lstOriginalText As New List(Of SampledOriginalText)
        Public ReadOnly Property OriginalTextList() As List(Of SampledOriginalText)
            Get
                Return m_lstOriginalText
            End Get
        End Property

        Private m_strSign As String
        ''' <summary>
        ''' 参考サインを参照します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Sign() As String
            Get
                Return m_strSign
            End Get
        End Property

        Public Sub New(ByVal strWord As String, Optional ByVal strSign As String = "")
            m_strWord = strWord
            m_strSign = strSign
        End Sub

        ''' <summary>
        ''' Count goes up on every call, but each distinct text is stored only once. Example: adding
        ''' texts "A", "A" and "B" gives a Count of 3 and a list of two entries.
        ''' </summary>
        Public Sub AddOriginalText(ByVal sot As SampledOriginalText)
            m_intCount += 1
            If m_lstOriginalText.Exists(Function(x) x.Text = sot.Text) = False Then
                m_lstOriginalText.Add(sot)
            End If
        End Sub

        Private m_intCount As Integer = 0
        ''' <summary>
        ''' 出現回数
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_intCount
            End Get
        End Property

        ''' <summary>
        ''' 単語の種類（符号付きか上位語か）
        ''' </summary>
        Public ReadOnly Property Type() As WORD_TYPE
            Get
                ' A Nothing sign also compares equal to "" in VB, so a word without a sign is
                ' reported as WithAboveWordOnly.
                If m_strSign <> "" Then
                    Return WORD_TYPE.WithSignOnly
                End If
                Return WORD_TYPE.WithAboveWordOnly
            End Get
        End Property

    End Class

    ''' <summary>
    ''' サイン利用の原文
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SampledOriginalText
        Private m_strText As String
        ''' <summary>
        ''' 原文を参照します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get
        End Property

        Private m_strTypeWord As String
        ''' <summary>
        ''' 原文の分類を取得します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TypeWord() As String
            Get
                Return m_strTypeWord
            End Get
        End Property

        Public Sub New(ByVal strText As String, Optional ByVal strTypeWord As String = "")
            m_strText = strText
            m_strTypeWord = strTypeWord
        End Sub
    End Class

    Public Class DocInfo
        Private m_strBody As String = ""
        ''' <summary>
        ''' 文章を取得・指定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Body() As String
            Get
                Return m_strBody
            End Get
            Set(ByVal value As String)
                m_strBody = value
            End Set
        End Property

        Private m_strBody_BeforeEdit As String = ""
        ''' <summary>
        ''' 編集前の文章を取得・指定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Body_BeforeEdit() As String
            Get
                Return m_strBody_BeforeEdit
            End Get
            Set(ByVal value As String)
                m_strBody_BeforeEdit = value
            End Set
        End Property

        Private m_blnSetDefaultFormData As Boolean = False
        ''' <summary>
        ''' 既定の書式を適用したかどうかのフラグを取得・指定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SetDefaultFormData() As Boolean
            Get
                Return m_blnSetDefaultFormData
            End Get
            Set(ByVal value As Boolean)
                m_blnSetDefaultFormData = value
            End Set
        End Property

        ''' <summary>
        ''' The history list and its current position. An index of -1 means no entry has been
        ''' recorded yet, and entries after the index can be reached with Redo.
        ''' </summary>
        Private m_lstUndoBuffer As New List(Of DocUndoBuffer)
        Private m_intCurrentIdx As Integer = -1

        ''' <summary>
        ''' Takes the current body as the new baseline, so IsModified becomes False until Body
        ''' changes again, and clears the default-format flag.
        ''' </summary>
        Public Sub SetBodyToBeforeEdit()
            m_strBody_BeforeEdit = m_strBody
            m_blnSetDefaultFormData = False
        End Sub

        ''' <summary>
        ''' Records strBody as a history entry unless, after normalisation, it matches the current
        ''' entry. In that case only the bookmark (and, with blnReplaceCurrentBuffer, the body) of
        ''' the current entry is updated. An empty body is ignored and raises no event.
        ''' </summary>
        Public Sub SetUndoBuffer(ByVal strBody As String, Optional ByVal strBookMark As String = "", Optional ByVal blnReplaceCurrentBuffer As Boolean = False)

            '★微妙にHTMLが変わるのでタグを全削除してからバッファを持つように修正
            strBody = Regex.Replace("" & strBody, "[\r\n]", "")
            ' Drops runs of line breaks or non-breaking spaces that sit directly before a
            ' paragraph tag. For example, "a&nbsp;<br></p>" becomes "a</p>".
            strBody = Regex.Replace("" & strBody, "(<br/?>|&nbsp;)+(</?p(\s+[^>]*)?>)", "$2", RegexOptions.IgnoreCase)
            ' Font tags are removed while their content is kept, so changes that only touch font
            ' markup do not create new history entries.
            strBody = Regex.Replace("" & strBody, "</?font(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)

            If strBody = "" Then
                Return
            End If
            Dim strBodyCurrent As String = ""
            Dim buffer As DocUndoBuffer
            If m_intCurrentIdx >= 0 Then
                buffer = m_lstUndoBuffer(m_intCurrentIdx)
                strBodyCurrent = buffer.BodyHtml
            End If
            Dim strCompare As String = strBody
            ' When the current entry does not end with a closing paragraph tag, the new body's
            ' last paragraph is unwrapped before comparing. Example: current "<p>a</p>b" and new
            ' "<p>a</p><p>b</p>" give a compare string of "<p>a</p>b", which counts as unchanged.
            If strBodyCurrent <> "" Then
                Dim m As Match = Regex.Match("" & strBodyCurrent, "</p(\s+[^>]*)?>", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
                If m.Success AndAlso m.Index + m.Length < strBodyCurrent.Length Then
                    Dim mCompare As Match = Regex.Match("" & strBody, "<p(\s+[^>]*)?>", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
                    If mCompare.Success Then
                        Dim i As Integer = mCompare.Index
                        strCompare = Microsoft.VisualBasic.Left(strBody, i) & Regex.Replace("" & Microsoft.VisualBasic.Mid(strBody, i + 1), "</?p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
                    End If
                Else
                    ' Reached when the current entry has no closing paragraph tag or ends exactly
                    ' on one. Every paragraph tag in the new body is then stripped for the
                    ' comparison.
                    strCompare = Regex.Replace("" & strBody, "</?p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
                End If
            End If
            ' Needs an existing entry. On the first call the history is empty, so the body is
            ' always appended, even with blnReplaceCurrentBuffer.
            If (strBody = strBodyCurrent OrElse strCompare = strBodyCurrent OrElse blnReplaceCurrentBuffer) AndAlso m_intCurrentIdx >= 0 Then
                buffer = m_lstUndoBuffer(m_intCurrentIdx)
                If strBookMark <> "" Then
                    buffer.BookMark = strBookMark
                End If
                If blnReplaceCurrentBuffer Then
                    buffer.BodyHtml = strBody
                End If
            Else

                Dim c As Integer = m_lstUndoBuffer.Count
                ' Example: with 305 entries and the index at 304, five of the oldest entries are
                ' removed, leaving 300 entries and an index of 299. The entry appended next makes
                ' 301, and the next append trims the list again.
                If c > 300 Then  '300超過ならば切る
                    Dim idx As Integer = c - 300
                    m_lstUndoBuffer.RemoveRange(0, idx)
                    c = 300
                    m_intCurrentIdx = m_intCurrentIdx - idx
                End If

                m_intCurrentIdx += 1

                ' Adding after one or more undos discards the redo entries. Example: with 5
                ' entries and the index at 2, the index becomes 3, entries 3 and 4 are removed,
                ' and the new entry becomes entry 3.
                If c > m_intCurrentIdx Then
                    m_lstUndoBuffer.RemoveRange(m_intCurrentIdx, c - m_intCurrentIdx)
                End If

                ' Empty paragraphs get a non-breaking space inside before they are stored, so the
                ' appended entry can differ from the normalised input. A replaced current entry
                ' keeps strBody unchanged.
                strBody = Regex.Replace("" & strBody, "(?<START><p(\s+[^>]*)?>)[\r\n]*(?<END></p(\s+[^>]*)?>)", "${START}&nbsp;${END}", RegexOptions.IgnoreCase)

                m_lstUndoBuffer.Add(New DocUndoBuffer(strBody, strBookMark))
            End If

            RaiseEvent UndoBufferUpdate(Me, New EventArgs)
        End Sub
        Public Event UndoBufferUpdate As UndoBufferUpdateEventHandler
        Public Delegate Sub UndoBufferUpdateEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        Public ReadOnly Property CanUndo() As Boolean
            Get
                ' The first entry is the base state, so undo is possible only when the index is
                ' above it.
                Return m_intCurrentIdx > 0
            End Get
        End Property
        Public ReadOnly Property CanRedo() As Boolean
            Get
                Return m_intCurrentIdx < m_lstUndoBuffer.Count - 1
            End Get
        End Property
        ''' <summary>
        ''' Moves the index back one step, raises the update event and returns the entry now
        ''' current. It returns Nothing and leaves the state unchanged when no undo is possible.
        ''' </summary>
        Public Function Undo() As DocUndoBuffer
            If CanUndo Then
                m_intCurrentIdx -= 1
                RaiseEvent UndoBufferUpdate(Me, New EventArgs)
                Return m_lstUndoBuffer(m_intCurrentIdx)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' The mirror of Undo: it steps forward only while entries remain after the index.
        ''' </summary>
        Public Function Redo() As DocUndoBuffer
            If CanRedo Then
                m_intCurrentIdx += 1
                RaiseEvent UndoBufferUpdate(Me, New EventArgs)
                Return m_lstUndoBuffer(m_intCurrentIdx)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 本文の部分が変わっているか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsModified() As Boolean
            Get
                ' Compares with the snapshot taken by SetBodyToBeforeEdit, or with whatever was
                ' assigned to Body_BeforeEdit.
                Return m_strBody <> m_strBody_BeforeEdit
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One history entry. SetUndoBuffer can change BookMark and BodyHtml on the current entry in
    ''' place, so callers holding this object see those changes.
    ''' </summary>
    Public Class DocUndoBuffer
        Private m_strBody As String
        Public Property BodyHtml() As String
            Get
                Return m_strBody
            End Get
            Set(ByVal value As String)
                m_strBody = value
            End Set
        End Property

        Private m_strBookMark As String
        Public Property BookMark() As String
            Get
                Return m_strBookMark
            End Get
            Set(ByVal value As String)
                m_strBookMark = value
            End Set
        End Property

        Public Sub New(ByVal strBody As String, Optional ByVal strBookMark As String = "")


            m_strBody = strBody
            m_strBookMark = strBookMark

        End Sub

    End Class

    Public Class SignData
        Private m_intRowNo As Integer = 0
        ''' <summary>
        ''' テーブルの行番号
        ''' <para>List(Of SignData)に格納されているデータ順</para>
        ''' <para>⇒同じ順の文書内サイン行取得処理に依存</para>
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RowNo() As Integer
            Get
                Return m_intRowNo
            End Get
            Set(ByVal value As Integer)
                m_intRowNo = value
            End Set
        End Property

        Private m_blnErr As Boolean = False
        Public Property Err() As Boolean
            Get
                Return m_blnErr
            End Get
            Set(ByVal value As Boolean)
                m_blnErr = value
            End Set
        End Property

        Private m_strSign As String = ""
        Public Property Sign() As String
            Get
                Return m_strSign
            End Get
            Set(ByVal value As String)
                m_strSign = value
            End Set
        End Property

        Private m_strExplanation As String = ""
        Public Property Explanation() As String
            Get
                Return m_strExplanation
            End Get
            Set(ByVal value As String)
                m_strExplanation = value
            End Set
        End Property

        Public Sub New(ByVal intRowNo As Integer, ByVal blnErr As Boolean, ByVal strSign As String, ByVal strExplanation As String)
            m_intRowNo = intRowNo
            m_blnErr = blnErr
            m_strSign = strSign
            m_strExplanation = strExplanation
        End Sub

        ''' <summary>
        ''' 符号（エラー行は空）
        ''' </summary>
        Public ReadOnly Property SignNum() As String
            Get
                ' Error rows report an empty number, while the raw value stays readable through
                ' Sign.
                If m_blnErr Then Return ""
                Return m_strSign
            End Get
        End Property

        ''' <summary>
        ''' 符号の名称（エラー行は空）
        ''' </summary>
        Public ReadOnly Property SignName() As String
            Get
                If m_blnErr Then Return ""
                Return m_strExplanation
            End Get
        End Property

        ''' <summary>
        ''' 符号の英字の前置部分（"S10"の"S"）
        ''' </summary>
        Public ReadOnly Property SignType() As String
            Get
                ' Takes the leading ASCII or full-width Latin letters. For example, "S10" gives
                ' "S", "10" gives "", and an error row gives "". The "" & prefix keeps a Nothing
                ' value from throwing.
                Return System.Text.RegularExpressions.Regex.Match("" & SignNum, "^[A-Za-zＡ-Ｚａ-ｚ]*").Value
            End Get
        End Property

        ''' <summary>
        ''' 符号の並び順のキー
        ''' </summary>
        Public ReadOnly Property NumSortKey() As clsPatStory_Common_CW_BL.SignNumSortKey
            Get
                ' Built from SignNum, so every error row sorts under the key made from "".
                Return New clsPatStory_Common_CW_BL.SignNumSortKey(SignNum)
            End Get
        End Property

        Public ReadOnly Property SortKey() As clsPatStory_Common_CW_BL.SignNumSortKey
            Get
                ' Another name for NumSortKey, so both properties give the same ordering.
                Return NumSortKey
            End Get
        End Property
    End Class

    ''' <summary>
    ''' ListSignData
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ListSignData
        Private m_lstSignData As New List(Of SignData)
        Public ReadOnly Property List() As List(Of SignData)
            Get
                Return m_lstSignData
            End Get
        End Property

        Private m_lstSignName_Org As New List(Of KeyValuePair(Of String, String))
        ''' <summary>
        ''' 変換前のサイン名をArialー原文に変換したものに対して、変換前のサイン名が重複しているものを取得します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property OriginalSignNameList() As List(Of KeyValuePair(Of String, String))
            Get
                Return m_lstSignName_Org
            End Get
        End Property

        ''' <summary>
        ''' Parses the sign text with GetSignData. By default entries are split on line feeds, and
        ''' the sign is split from its name on a full-width space.
        ''' </summary>
        Public Sub New(ByVal strSignText As String, _
                       Optional ByVal strSepEachSigns As String = vbLf, _
                       Optional ByVal strSepSignName As String = "　", _
                       Optional ByVal blnConvertToWideChar As Boolean = True)
            GetSignData(strSignText, strSepEachSigns, strSepSignName, blnConvertToWideChar)

        End Sub

        ''' <summary>
        ''' Leaves the list empty, for callers that fill List themselves.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' 重複サインテキストを取得する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RepeatedSignText() As String

            Dim aryData As SignData
            Dim lstRepeat As New List(Of String)
            Dim strRepeat As String = ""
            For idx As Integer = 0 To m_lstSignData.Count - 1
                aryData = m_lstSignData(idx)

                '重複のチェック
                If Not aryData.Err Then
                    ' The reference check keeps a row from matching itself. The other row may be
                    ' an error row, because only the outer row is checked for Err.
                    If m_lstSignData.Exists(Function(x) Not Object.ReferenceEquals(x, aryData) AndAlso x.Sign = aryData.Sign) Then
                        ' Records each repeated sign once, even when it appears three or more
                        ' times.
                        If Not lstRepeat.Exists(Function(x) x = aryData.Sign) Then
                            lstRepeat.Add(aryData.Sign)
                        End If
                    End If
                End If
            Next
            '重複サインテキスト生成
            For idx As Integer = 0 To lstRepeat.Count - 1
                If strRepeat <> "" Then
                    strRepeat += "、"
                End If
                strRepeat += lstRepeat(idx)
            Next

            Return strRepeat
        End Function

    End Class

End Class

' Nested data types for document images, undo history and sign lists used by the document editor.
' ImageInfo holds one image with its temporary files, its display and document angles and its
' groups of sign rectangles, and can copy itself and compare itself with another instance.
' DocDataImage attaches a document ID, record ID and image number to one ImageInfo and disposes
' it. DocInfo keeps the edited HTML body, a snapshot of it taken before editing, and a linear
' undo/redo list of DocUndoBuffer entries. SampledWord, SampledOriginalText, SignData and
' ListSignData carry results of reading words and signs.
Option Strict Off
Option Explicit On

Imports AddInDBMng_CW.clsPatStory_BaseDB_CW
Imports AddInDBMng_CW.clsPatStory_BaseDF_CW
Imports AddInDBMng_CW.clsPatStory_BaseForm_CW
Imports AddInDBMng_CW.clsPatStory_Common_CW_BL

Imports System
Imports System.Collections.Generic
Imports System.Drawing

Partial Public Class clsPatStory_DocCommon_CW

#Region ""
    Partial Public Class ImageInfo
        Implements IDisposable

#Region "定数"

#End Region

#Region "メンバー変数"

#End Region

#Region "列挙体"

        ''' <summary>
        ''' Auto is the default format in SetInit and is also passed as a placeholder when Copy
        ''' shares temp files, because Copy sets FormatType from the source right afterwards.
        ''' </summary>
        Public Enum IMAGE_FORMAT_TYPE
            Auto = 0
            Binary = 1
            GrayScale = 2
            Original = 3
        End Enum

#End Region

#Region "メソッド"

        ''' <summary>
        ''' Builds an independent ImageInfo in one of two ways. With blnShareTempInstance the new
        ''' object is handed the same temp-file objects, current image and size through
        ''' SetImageTemp. Otherwise a new ImageInfo is built again from the original temp file's
        ''' path, using the source's format and cut-off. Both ways then copy the text, both angles,
        ''' AllowCheckSign and every sign-area group.
        ''' </summary>
        Public Function Copy(Optional blnShareTempInstance As Boolean = False) As ImageInfo

            Dim img As ImageInfo
            Dim strFile As String = ""

            ' The constructor gets an empty path so it opens no file of its own; the shared temp
            ' objects are attached afterwards.
            If (blnShareTempInstance) Then
                img = New ImageInfo(m_imgType, "", IMAGE_FORMAT_TYPE.Auto, DEFAULT_LUMINANCE_CUT_OFF, True)
                img.FormatType = m_fmtType
                img.CutOff = m_intCutOff
                img.SetImageTemp(m_tmpOrgFile, m_tmpDispFile, m_tmpCurImg, m_sizImage)
            Else
                ' With no original temp file the path stays empty, and SetInit then leaves
                ' TempFile as Nothing.
                If (m_tmpOrgFile IsNot Nothing) Then
                    strFile = m_tmpOrgFile.FileName
                End If
                img = New ImageInfo(m_imgType, strFile, m_fmtType, m_intCutOff, True)
            End If

            img.Text = Text
            img.DisplayAngle = DisplayAngle
            img.DocumentAngle = DocumentAngle
            img.AllowCheckSign = AllowCheckSign

            ' Each group is added through its own Copy, so later edits to the copy's groups do not
            ' change this list's entries.
            For Each ars As FigureSignAreas In m_lstFigureSignAreas
                img.FigureSignAreaList.Add(ars.Copy())
            Next

            Return img

        End Function

        ''' <summary>
        ''' Returns True when img differs from this instance in temp file, sign-area groups, text,
        ''' angles or AllowCheckSign, and also when img is Nothing. The groups are compared as an
        ''' unordered collection.
        ''' </summary>
        Public Function IsModified(img As ImageInfo) As Boolean

            If (img Is Nothing) Then
                Return True
            End If

            Dim tmp As clsUtil_CW.TempFile = img.TempFile

            ' Truth table of the Xor: both temp files Nothing gives False, so the check continues;
            ' only one of them Nothing gives True; both set and Equals true gives False; both set
            ' and Equals false gives True.
            If ((m_tmpOrgFile Is Nothing) Xor
                    (tmp Is Nothing OrElse (m_tmpOrgFile IsNot Nothing AndAlso Not m_tmpOrgFile.Equals(tmp)))) Then
                Return True
            End If

            ' Different group counts already mean modified, and this check lets the matching below
            ' assume equal sizes.
            If (img.FigureSignAreaList.Count <> m_lstFigureSignAreas.Count) Then
                Return True
            End If

            ' The work copy takes out each matched group, so a single group in img cannot count as
            ' the match for two equal groups here.
            Dim lstWork As New List(Of FigureSignAreas)
            lstWork.AddRange(img.FigureSignAreaList)

            For Each arsCur As FigureSignAreas In m_lstFigureSignAreas
                Dim arsFound As FigureSignAreas = lstWork.Find(
                    Function(x)
                        Return IsSameFigureSignAreas(x, arsCur)
                    End Function)

                If (arsFound Is Nothing) Then
                    Return True
                End If

                lstWork.Remove(arsFound)
            Next

            ' Every group here found its own match, so with equal counts lstWork is empty. The
            ' result then rests on the four scalar properties: all equal returns False (not
            ' modified), any difference falls through to True.
            If (lstWork.Count <> 0 OrElse
                    (img.Text = m_strText AndAlso
                     img.DisplayAngle = m_angDisplay AndAlso
                     img.DocumentAngle = m_angDoc AndAlso
                     img.AllowCheckSign = m_blnAllowCheckSign)) Then
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Two groups are the same when all eight scalar fields are equal and their rectangle lists
        ''' hold the same rectangles with the same multiplicity, in any order.
        ''' </summary>
        Private Function IsSameFigureSignAreas(ars1 As FigureSignAreas, ars2 As FigureSignAreas) As Boolean

            If (ars1.Sign = ars2.Sign AndAlso
                    ars1.Exponent = ars2.Exponent AndAlso
                    ars1.Unit = ars2.Unit AndAlso
                    ars1.KeyWord = ars2.KeyWord AndAlso
                    ars1.ExceptWord = ars2.ExceptWord AndAlso
                    ars1.SameParaOnCol = ars2.SameParaOnCol AndAlso
                    ars1.SameParaOnRow = ars2.SameParaOnRow AndAlso
                    ars1.TargetIndex = ars2.TargetIndex) Then

                Dim lst1 As List(Of Rectangle) = ars1.SignAreaList
                Dim lst2 As List(Of Rectangle) = ars2.SignAreaList

                If (lst1.Count <> lst2.Count) Then
                    Return False
                End If

                ' Multiset check: each rectangle of lst1 takes out one equal entry of the copy of
                ' lst2. Example: {A,A,B} against {A,B,B} leaves {B}, so the result is False
                ' although the counts are both 3.
                Dim lstWork As New List(Of Rectangle)
                lstWork.AddRange(lst2)

                For Each rec As Rectangle In lst1
                    lstWork.Remove(rec)
                Next

                Return (lstWork.Count = 0)

            End If

            Return False

        End Function

        ''' <summary>
        ''' Returns a new Bitmap of the current image turned to the document angle, or Nothing when
        ''' the original temp file does not exist. Any exception while loading or rotating also
        ''' yields Nothing. The caller owns the returned Bitmap and must dispose it.
        ''' </summary>
        Public Function GetDocumentImage() As Bitmap

            Dim bmp As Bitmap = Nothing

            Try
                If (m_tmpOrgFile.ExistTempFile()) Then
                    ' The existence check is on the original temp file, but the pixels are loaded
                    ' from the current-image temp file.
                    bmp = New Bitmap(m_tmpCurImg.FileName)
                    RotateImage(bmp, AngleToRotationFrom0(m_angDoc))
                End If

                Return bmp

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' The four public overloads each set one input or none, pass defaults for the rest to the
        ''' three-argument GetDisplayImage, and turn any exception into a Nothing result.
        ''' </summary>
        Public Function GetDisplayImage(htc As HilightTextColor) As Bitmap

            Try
                Return GetDisplayImage(htc, False, Nothing)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Function GetDisplayImage(arec() As Rectangle) As Bitmap

            Try
                Return GetDisplayImage(Nothing, False, arec)
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Function GetDisplayImage(blnHilightTableNum As Boolean) As Bitmap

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
        ''' Both Rotate methods set the property through its setter to the angle that
        ''' GetRotatedAngle derives from the current angle and the rotation step.
        ''' </summary>
        Public Sub RotateDisplayAngle(rot As IMAGE_ROTATION)

            DisplayAngle = GetRotatedAngle(DisplayAngle, rot)

        End Sub

        Public Sub RotateDocumentAngle(rot As IMAGE_ROTATION)

            DocumentAngle = GetRotatedAngle(DocumentAngle, rot)

        End Sub

        ''' <summary>
        ''' Records new sign rectangles for strSign. Each input is clipped to the image bounds, and
        ''' those with no area are dropped. Existing rectangles that overlap a new one are removed
        ''' from every group, and groups left empty are dropped. The new rectangles are then
        ''' appended to an existing group with the same Sign (when blnMarge) or put in a new group,
        ''' which is returned.
        ''' </summary>
        Public Function AddSignAreas(strSign As String, blnMarge As Boolean, ParamArray arecSignArea() As Rectangle) As FigureSignAreas

            Dim arecValid() As Rectangle
            Dim ars As FigureSignAreas
            Dim lstRec As List(Of Rectangle)
            Dim lstRemove As New List(Of FigureSignAreas)

            ars = Nothing

            ' Example: with an image of 100x50, a rectangle at (90,40) of size 20x20 is clipped to
            ' (90,40) of size 10x10, and one at (200,0) falls outside and is dropped.
            Dim recImage As New Rectangle(New Point(0, 0), m_sizImage)

            lstRec = New List(Of Rectangle)

            For Each rec As Rectangle In arecSignArea
                Dim recInter As Rectangle = Rectangle.Intersect(rec, recImage)
                If (Not recInter.IsEmpty) Then
                    lstRec.Add(recInter)
                End If
            Next

            arecValid = lstRec.ToArray()

            ' Existing rectangles for which IsIntersectRectangle reports overlap with a new
            ' rectangle at the 0.7 threshold are deleted, so a redrawn area replaces the old one
            ' instead of stacking on it.
            For Each arsCur As FigureSignAreas In m_lstFigureSignAreas

                For Each recNew As Rectangle In arecValid
                    lstRec.Add(recNew)

                    Dim lstDel As List(Of Rectangle) = arsCur.SignAreaList.FindAll(
                        Function(x)
                            Return clsUtil_CW.IsIntersectRectangle(x, recNew, 0.7)
                        End Function)

                    For Each recDel As Rectangle In lstDel
                        arsCur.SignAreaList.Remove(recDel)
                    Next
                Next

                If (arsCur.SignAreaList.Count = 0) Then
                    lstRemove.Add(arsCur)
                End If

            Next

            ' Emptied groups are collected first and removed after the loop, because removing
            ' items from m_lstFigureSignAreas while it is being enumerated by For Each would
            ' throw.
            For Each arsDel As FigureSignAreas In lstRemove
                m_lstFigureSignAreas.Remove(arsDel)
            Next

            ' Without blnMarge, or when no group has this sign, a new group is created. This
            ' happens even when every input rectangle was dropped, so the group can hold no
            ' rectangles.
            If (blnMarge) Then
                ars = m_lstFigureSignAreas.Find(
                    Function(x)
                        Return (x.Sign = strSign)
                    End Function)
            End If

            If (ars Is Nothing) Then
                ars = New FigureSignAreas(strSign, arecValid)
                m_lstFigureSignAreas.Add(ars)
            Else
                ars.SignAreaList.AddRange(arecValid)
            End If

            Return ars

        End Function

        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

        ''' <summary>
        ''' Wraps strFile in a TempFile only when the path is non-empty and the file exists.
        ''' Otherwise Nothing is passed on, so a missing file gives an image without a temp file and
        ''' no error.
        ''' </summary>
        Private Sub SetInit(imgType As IMAGE_TYPE, Optional strFile As String = "",
                            Optional fmt As IMAGE_FORMAT_TYPE = IMAGE_FORMAT_TYPE.Auto,
                            Optional intCutOffPercent As Integer = 70,
                            Optional blnConvImageFormat As Boolean = True)

            Dim tmp As clsUtil_CW.TempFile = Nothing

            If (strFile <> "" AndAlso System.IO.File.Exists(strFile)) Then
                tmp = New clsUtil_CW.TempFile(strFile, False)
            End If

            SetInit(imgType, tmp, fmt, intCutOffPercent, blnConvImageFormat)

        End Sub

        ''' <summary>
        ''' Stores the conversion flag, image type, format and cut-off before assigning TempFile, so
        ''' that the property setter runs with these settings already in place.
        ''' </summary>
        Private Sub SetInit(imgType As IMAGE_TYPE, tmpFile As clsUtil_CW.TempFile, fmt As IMAGE_FORMAT_TYPE,
                            Optional intCutOffPercent As Integer = 70,
                            Optional blnConvImageFormat As Boolean = True)

            m_blnConvImageFormat = blnConvImageFormat
            m_imgType = imgType
            m_fmtType = fmt
            m_intCutOff = intCutOffPercent
            TempFile = tmpFile

        End Sub

        ''' <summary>
        ''' Tolerates Nothing, so callers can pass a temp-file field that was never set.
        ''' </summary>
        Private Sub DisposeTempFile(tmpFile As clsUtil_CW.TempFile)

            If (tmpFile IsNot Nothing) Then
                tmpFile.Dispose()
            End If

        End Sub

#End Region

    End Class
#End Region

#Region ""
    ''' <summary>
    ''' Ties an ImageInfo to a document ID, record ID and image number, and owns that ImageInfo:
    ''' disposing this object disposes it.
    ''' </summary>
    Public Class DocDataImage
        Implements IDisposable

#Region "メンバー変数"

        Private m_strDoc As String = ""
        Private m_intID As Integer = 0
        Private m_strNo As String
        Private m_img As ImageInfo
        Private m_blnDisposed As Boolean = False

#End Region

#Region "コンストラクタ"

        Public Sub New(strDoc As String, intID As Integer, strNo As String, img As ImageInfo)

            SetInit(strDoc, intID, strNo, img)

        End Sub

        ''' <summary>
        ''' m_strDoc and m_intID still hold their initializer values here ("" and 0), because field
        ''' initializers run before the constructor body.
        ''' </summary>
        Public Sub New(strNo As String, img As ImageInfo)

            SetInit(m_strDoc, m_intID, strNo, img)

        End Sub

#End Region

        ''' <summary>
        ''' m_blnDisposed makes repeated calls harmless. The image is disposed only on the explicit
        ''' Dispose path (disposing = True).
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

            If (Not m_blnDisposed) Then
                If (disposing AndAlso m_img IsNot Nothing) Then
                    m_img.Dispose()
                End If
                m_blnDisposed = True
            End If

        End Sub

#Region "プロパティ"

        Public ReadOnly Property ID() As Integer
            Get
                Return m_intID
            End Get
        End Property

        Public ReadOnly Property DocID() As String
            Get
                Return m_strDoc
            End Get
        End Property

        Public Property ImageNo() As String
            Get
                Return m_strNo
            End Get
            Set(ByVal Value As String)
                m_strNo = Value
            End Set
        End Property

        Public Property Image() As ImageInfo
            Get
                Return m_img
            End Get
            Set(ByVal Value As ImageInfo)
                m_img = Value
            End Set
        End Property

        ''' <summary>
        ''' 図番号の並び順のキー
        ''' </summary>
        Public ReadOnly Property IdxKey() As SignNumSortKey
            Get
                ' A new sort key is built from ImageNo on each read, so the key follows later
                ' changes to ImageNo.
                Return New SignNumSortKey(m_strNo)
            End Get
        End Property

        ''' <summary>
        ''' False when there is no ImageInfo, or when the ImageInfo reports that it has no image.
        ''' </summary>
        Public ReadOnly Property ExistImage() As Boolean
            Get
                If (m_img Is Nothing OrElse Not m_img.ExistImage) Then
                    Return False
                End If
                Return True
            End Get
        End Property

#End Region

#Region "メソッド"

        ''' <summary>
        ''' Keeps the IDs and number and copies the image through ImageInfo.Copy with the same
        ''' sharing choice.
        ''' </summary>
        Public Function Copy(Optional blnShareTempInstance As Boolean = False) As DocDataImage

            Dim docImg As New DocDataImage(m_strDoc, m_intID, m_strNo, Image.Copy(blnShareTempInstance))
            Return docImg

        End Function

        Public Function EqualNo(strNo As String) As Boolean

            Return (strNo = m_strNo)

        End Function

        ''' <summary>
        ''' A Nothing argument counts as modified. When this object has no image, the result is True
        ''' only if the other one has an image. Otherwise the comparison is left to
        ''' ImageInfo.IsModified.
        ''' </summary>
        Public Function IsModified(docImg As DocDataImage) As Boolean

            If (docImg Is Nothing) Then
                Return True
            End If

            If (m_img Is Nothing) Then
                Return (docImg.Image IsNot Nothing)
            End If

            Return m_img.IsModified(docImg.Image)

        End Function

        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

        Private Sub SetInit(strDoc As String, intID As Integer, strNo As String, img As ImageInfo)

            m_strDoc = strDoc
            m_intID = intID
            m_strNo = strNo
            m_img = img

        End Sub

#End Region

    End Class
#End Region

#Region ""
    ''' <summary>
    ''' A sampled word with an optional sign, collecting the distinct original texts it was read
    ''' from.
    ''' </summary>
    Public Class SampledWord

        Private m_strWord As String
        Private m_lstOriginalText As List(Of SampledOriginalText)
        Private m_strSign As String

        Public Sub New(strWord As String, Optional strSign As String = "")

            m_lstOriginalText = New List(Of SampledOriginalText)
            m_strWord = strWord
            m_strSign = strSign

        End Sub

        Public ReadOnly Property Word() As String
            Get
                Return m_strWord
            End Get
        End Property

        Public ReadOnly Property OriginalTextList() As List(Of SampledOriginalText)
            Get
                Return m_lstOriginalText
            End Get
        End Property

        Public ReadOnly Property Sign() As String
            Get
                Return m_strSign
            End Get
        End Property

        ''' <summary>
        ''' Ignores an entry whose Text is already listed, so the first entry for a text is kept and
        ''' a later TypeWord for that same text is dropped.
        ''' </summary>
        Public Sub AddOriginalText(sot As SampledOriginalText)

            If (Not m_lstOriginalText.Exists(
                Function(x)
                    Return (x.Text = sot.Text)
                End Function)) Then

                m_lstOriginalText.Add(sot)

            End If

        End Sub

    End Class
#End Region

#Region ""

    ''' <summary>
    ''' サンプル読み取り時にビュー表示する読み取り対象の検出結果単語、
    ''' およびその変形単語をリストアップするための情報
    ''' </summary>
    Public Class SampledOriginalText

        Private m_strText As String
        Private m_strTypeWord As String

        Public Sub New(strText As String, Optional strTypeWord As String = "")

            m_strText = strText
            m_strTypeWord = strTypeWord

        End Sub

        '読み取った単語（変形前）
        Public ReadOnly Property Text() As String
            Get
                Return m_strText
            End Get
        End Property

        '読み取った単語の型
        Public ReadOnly Property TypeWord() As String
            Get
                Return m_strTypeWord
            End Get
        End Property

    End Class
#End Region

#Region ""
    ''' <summary>
    ''' Holds the HTML body being edited, a snapshot of it taken before editing, and a linear undo
    ''' history whose current position is m_intCurrentIdx.
    ''' </summary>
    Public Class DocInfo

#Region "イベント"

        Public Event UndoBufferUpdate(sender As Object, e As EventArgs)

#End Region

#Region "メンバー変数"

        Private m_strBody As String = ""
        Private m_strBody_BeforeEdit As String = ""
        Private m_blnSetDefaultFormData As Boolean = False
        Private m_lstUndoBuffer As New List(Of DocUndoBuffer)
        ''' <summary>
        ''' -1 means nothing has been recorded yet. Otherwise it is the index of the entry that
        ''' matches the current body.
        ''' </summary>
        Private m_intCurrentIdx As Integer = -1

#End Region

#Region "プロパティ"

        Public Property Body() As String
            Get
                Return (m_strBody)
            End Get
            Set(ByVal Value As String)
                m_strBody = Value
            End Set
        End Property

        Public Property Body_BeforeEdit() As String
            Get
                Return (m_strBody_BeforeEdit)
            End Get
            Set(ByVal Value As String)
                m_strBody_BeforeEdit = Value
            End Set
        End Property

        Public Property SetDefaultFormData() As Boolean
            Get
                Return (m_blnSetDefaultFormData)
            End Get
            Set(ByVal Value As Boolean)
                m_blnSetDefaultFormData = Value
            End Set
        End Property
        ''' <summary>
        ''' Entry 0 is the oldest state kept, so undo needs the index to be at least 1.
        ''' </summary>
        Public ReadOnly Property CanUndo() As Boolean
            Get
                Return (m_intCurrentIdx > 0)
            End Get
        End Property

        ''' <summary>
        ''' True while entries remain after the current one, that is after one or more Undo calls
        ''' with nothing new recorded since.
        ''' </summary>
        Public ReadOnly Property CanRedo() As Boolean
            Get
                Return (m_intCurrentIdx < m_lstUndoBuffer.Count - 1)
            End Get
        End Property

        ''' <summary>
        ''' Compares the current body with the last snapshot taken by SetBodyToBeforeEdit or set
        ''' through Body_BeforeEdit.
        ''' </summary>
        Public ReadOnly Property IsModified() As Boolean
            Get
                Return (m_strBody <> m_strBody_BeforeEdit)
            End Get
        End Property

#End Region

#Region "メソッド"

        ''' <summary>
        ''' Takes the current body as the new unmodified baseline and clears the default-form-data
        ''' flag.
        ''' </summary>
        Public Sub SetBodyToBeforeEdit()

            m_strBody_BeforeEdit = m_strBody
            m_blnSetDefaultFormData = False

        End Sub

        ''' <summary>
        ''' Records strBody as a new undo step when it differs from the current entry. With
        ''' blnReplaceCurrentBuffer, or when it is unchanged, it updates the current entry in place
        ''' instead. Redo entries are discarded when a new step is recorded.
        ''' </summary>
        Public Sub SetUndoBuffer(
                ByVal strBody As String, Optional strBookMark As String = "",
                Optional blnReplaceCurrentBuffer As Boolean = False)

            ' These three steps normalize the HTML before any comparison. They drop CR/LF, drop
            ' runs of "<br>" or "&nbsp;" directly before a paragraph tag, and remove font tags. If
            ' nothing is left, the call returns without recording anything or raising
            ' UndoBufferUpdate.
            strBody = Text.RegularExpressions.Regex.Replace("" & strBody, "[\r\n]", "")
            strBody = Text.RegularExpressions.Regex.Replace("" & strBody, "(<br/?>|&nbsp;)+(</?p(\s+[^>]*)?>)", "$2", Text.RegularExpressions.RegexOptions.IgnoreCase)
            strBody = Text.RegularExpressions.Regex.Replace("" & strBody, "</?font(\s+[^>]*)?>", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

            If (strBody = "") Then
                Return
            End If

            ' The current entry, not the last one in the list, is the baseline, so after an Undo
            ' the new body is compared with the state it was undone to.
            Dim strBeforeBody As String = ""
            Dim udbBefore As DocUndoBuffer

            If (m_intCurrentIdx >= 0) Then
                udbBefore = m_lstUndoBuffer(m_intCurrentIdx)
                strBeforeBody = udbBefore.BodyHtml
            End If

            Dim strBodyRev As String = strBody

            ' strBodyRev is the new body with paragraph tags removed in the same way the stored
            ' baseline lost its last paragraph mark. A body equal to the baseline after this
            ' removal is not counted as a change.
            If (strBeforeBody <> "") Then
                '1つ前のBufferにてLastParagraphのMark(=</P>)を削除しているので
                '現在のBody中の不要なタグを削除
                Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(
                    "" & strBeforeBody, "</p(\s+[^>]*)?>", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.RightToLeft)

                ' Branch taken when the baseline has text after its last closing p tag. Example:
                ' baseline "<p>a</p>b" and body "<p>a</p><p>b</p>": the last opening p in the body
                ' is at index 8, the tags from there on are removed, giving "<p>a</p>b", which
                ' equals the baseline.
                If (m.Success AndAlso m.Index + m.Length < strBeforeBody.Length) Then

                    Dim m2 As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(
                        "" & strBody, "<p(\s+[^>]*)?>", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.RightToLeft)

                    If (m2.Success) Then
                        Dim pos As Integer = m2.Index

                        strBodyRev = Strings.Left(strBody, pos) & Text.RegularExpressions.Regex.Replace(
                            "" & Strings.Mid(strBody, pos + 1), "</?p(\s+[^>]*)?>", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                    End If

                Else
                    ' Baseline has no closing p tag or ends with one: every p tag in the body is
                    ' removed. Example: baseline "ab" and body "<p>ab</p>" give "ab", so no new
                    ' step is recorded.
                    strBodyRev = Text.RegularExpressions.Regex.Replace(
                        "" & strBody, "</?p(\s+[^>]*)?>", "", Text.RegularExpressions.RegexOptions.IgnoreCase)

                End If
            End If

            ' A new step is recorded when neither the raw nor the revised body matches the
            ' baseline and no in-place replacement was requested. It is also always recorded when
            ' the history is empty, even with blnReplaceCurrentBuffer.
            If ((strBody <> strBeforeBody AndAlso
                    strBodyRev <> strBeforeBody AndAlso
                    Not blnReplaceCurrentBuffer) OrElse
                    m_intCurrentIdx < 0) Then

                Dim intLen As Integer = m_lstUndoBuffer.Count
                ' The oldest entries are trimmed before the add, so the list can hold 301 entries
                ' until the next call. Example: 305 entries at index 304 become 300 entries at
                ' index 299, and after the add there are 301 at index 300.
                If (intLen > 300) Then
                    Dim intRemove As Integer = intLen - 300

                    m_lstUndoBuffer.RemoveRange(0, intRemove)
                    intLen = 300
                    m_intCurrentIdx -= intRemove
                End If

                m_intCurrentIdx += 1

                ' Drops every redo entry at or after the new position. Example: 5 entries at index
                ' 2 after two undos: the index becomes 3, entries 3 and 4 are removed, and the new
                ' body becomes entry 3.
                If (intLen > m_intCurrentIdx) Then
                    m_lstUndoBuffer.RemoveRange(m_intCurrentIdx, intLen - m_intCurrentIdx)
                End If

                '□で書き換えた場合、最後の<p></p>内が空の為、次の段落と同化されてしまう
                '対策として、一旦、最後の<p></p>内に&nbsp;を入れ同化を防止
                '（これ、最後じゃないとあかんねんな！）
                strBody = Text.RegularExpressions.Regex.Replace(
                    "" & strBody, "(?<START><p(\s+[^>]*)?>)[\r\n]*(?<END></p(\s+[^>]*)?>)", "${START}&nbsp;${END}",
                    Text.RegularExpressions.RegexOptions.IgnoreCase)

                ' The "&nbsp;" filling of empty paragraphs is applied only to the stored copy,
                ' after the comparisons above. When the current body is replaced in place below,
                ' it is stored without this filling.
                m_lstUndoBuffer.Add(New DocUndoBuffer(strBody, strBookMark))

            ElseIf (m_intCurrentIdx >= 0) Then

                ' In-place update: an empty bookmark leaves the stored one as it is, and the body
                ' is overwritten only when replacement was requested, without the &nbsp; filling.
                Dim udb As DocUndoBuffer = m_lstUndoBuffer(m_intCurrentIdx)

                If (strBookMark <> "") Then
                    udb.BookMark = strBookMark
                End If

                If (blnReplaceCurrentBuffer) Then
                    udb.BodyHtml = strBody
                End If
            End If

            ' Raised on every call that gets past the empty-body check, including calls that
            ' changed nothing.
            RaiseEvent UndoBufferUpdate(Me, New EventArgs)

        End Sub

        ''' <summary>
        ''' Moves back one entry and returns it after raising UndoBufferUpdate. Returns Nothing and
        ''' leaves the position unchanged when already at entry 0 or when the history is empty.
        ''' </summary>
        Public Function Undo() As DocUndoBuffer

            If (Me.CanUndo) Then

                m_intCurrentIdx -= 1
                RaiseEvent UndoBufferUpdate(Me, New EventArgs)

                Return (m_lstUndoBuffer(m_intCurrentIdx))

            End If

            Return (Nothing)

        End Function

        ''' <summary>
        ''' Moves forward one entry and returns it after raising UndoBufferUpdate. Returns Nothing
        ''' when no entries follow the current one.
        ''' </summary>
        Public Function Redo() As DocUndoBuffer

            If (Me.CanRedo) Then

                m_intCurrentIdx += 1
                RaiseEvent UndoBufferUpdate(Me, New EventArgs)

                Return (m_lstUndoBuffer(m_intCurrentIdx))

            End If

            Return (Nothing)

        End Function

#End Region

    End Class
#End Region

#Region ""
    ''' <summary>
    ''' One undo step. Both properties are writable so SetUndoBuffer can update the current step in
    ''' place.
    ''' </summary>
    Public Class DocUndoBuffer

        Private m_strBody As String
        Private m_strBookMark As String

        Public Sub New(strBody As String, Optional strBookMark As String = "")

            m_strBody = strBody
            m_strBookMark = strBookMark

        End Sub

        Public Property BodyHtml() As String
            Get
                Return m_strBody
            End Get
            Set(ByVal Value As String)
                m_strBody = Value
            End Set
        End Property

        Public Property BookMark() As String
            Get
                Return m_strBookMark
            End Get
            Set(ByVal Value As String)
                m_strBookMark = Value
            End Set
        End Property

    End Class
#End Region

#Region ""
    Public Class SignData

#Region "メンバー"

        Private m_intRowNo As Integer = 0
        Private m_blnErr As Boolean = False
        Private m_strSign As String = ""
        Private m_strExplanation As String = ""

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="intRowNo">行No</param>
        ''' <param name="blnErr">伝票認識エラーの場合、true</param>
        ''' <param name="strSign">所見符合</param>
        ''' <param name="strExplanation">所見説明文</param>
        Public Sub New(ByVal intRowNo As Integer, ByVal blnErr As Boolean, ByVal strSign As String,
                        ByVal strExplanation As String)

            m_intRowNo = intRowNo
            m_blnErr = blnErr
            m_strSign = strSign
            m_strExplanation = strExplanation

        End Sub

#End Region

#Region "プロパティ"

        ''' <summary>
        ''' 行No
        ''' </summary>
        Public Property RowNo() As Integer
            Get
                Return (m_intRowNo)
            End Get
            Set(ByVal Value As Integer)
                m_intRowNo = Value
            End Set
        End Property

        ''' <summary>
        ''' 読込みERR情報
        ''' </summary>
        Public Property Err() As Boolean
            Get
                Return (m_blnErr)
            End Get
            Set(ByVal Value As Boolean)
                m_blnErr = Value
            End Set
        End Property

        ''' <summary>
        ''' 所見符合
        ''' </summary>
        Public Property Sign() As String
            Get
                Return (m_strSign)
            End Get
            Set(ByVal Value As String)
                m_strSign = Value
            End Set
        End Property

        ''' <summary>
        ''' 所見説明文
        ''' </summary>
        Public Property Explanation() As String
            Get
                Return (m_strExplanation)
            End Get
            Set(ByVal Value As String)
                m_strExplanation = Value
            End Set
        End Property

        ''' <summary>
        ''' 文字列の種類（符号一覧から読めた符号か、読込みERRの説明か）
        ''' </summary>
        Public Enum STRING_TYPE
            LIST_STRING
            ERR_STRING
        End Enum

        ''' <summary>
        ''' Derived from Err on each read, so changing Err also changes the reported type.
        ''' </summary>
        Public ReadOnly Property StringType() As STRING_TYPE
            Get
                Return If(m_blnErr, STRING_TYPE.ERR_STRING, STRING_TYPE.LIST_STRING)
            End Get
        End Property

        ''' <summary>
        ''' 本体の文字列（符号）
        ''' </summary>
        Public ReadOnly Property MainString() As String
            Get
                Return m_strSign
            End Get
        End Property

        ''' <summary>
        ''' 符号の並び順のキー
        ''' </summary>
        Public ReadOnly Property SortKey() As clsPatStory_Common_CW_BL.SignNumSortKey
            Get
                ' A new key is built from the current Sign on each read.
                Return New clsPatStory_Common_CW_BL.SignNumSortKey(m_strSign)
            End Get
        End Property

#End Region

    End Class
#End Region

#Region ""
    Partial Public Class ListSignData

#Region "メンバー"

        Private m_lstSignData As List(Of SignData)
        ''' <summary>
        ''' Pairs of original sign and name, kept apart from the parsed SignData entries.
        ''' </summary>
        Private m_lstSignName_Org As List(Of KeyValuePair(Of String, String))

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal strSignText As String, Optional ByVal strSepEachSigns As String = vbLf,
                        Optional ByVal strSepSignName As String = "　", Optional blnConvertToWideChar As Boolean = True)

            ' Creates both lists and fills them by parsing strSignText with GetSignData. The
            ' defaults split entries at line feeds and the sign from its name at a full-width
            ' space, with conversion to wide characters on.
            m_lstSignData = New List(Of SignData)
            m_lstSignName_Org = New List(Of KeyValuePair(Of String, String))

            GetSignData(strSignText, strSepEachSigns, strSepSignName, blnConvertToWideChar)

        End Sub

        ''' <summary>
        ''' Leaves both lists empty for callers that fill List directly.
        ''' </summary>
        Public Sub New()

            m_lstSignData = New List(Of SignData)
            m_lstSignName_Org = New List(Of KeyValuePair(Of String, String))

        End Sub

#End Region

#Region "プロパティ"

        ''' <summary>
        ''' 所見データリスト
        ''' </summary>
        Public ReadOnly Property List() As List(Of SignData)
            Get
                ' Returns the live list, so callers' additions and removals change this object.
                Return m_lstSignData
            End Get
        End Property

        ''' <summary>
        ''' 原始所見名PAIRリスト
        ''' </summary>
        Public ReadOnly Property OriginalSignNameList() As List(Of KeyValuePair(Of String, String))
            Get
                Return m_lstSignName_Org
            End Get
        End Property

#End Region

    End Class
#End Region

End Class

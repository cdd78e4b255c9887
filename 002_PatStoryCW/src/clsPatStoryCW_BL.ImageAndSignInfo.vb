' Holds the data objects nested in clsPatStoryCW_BL. LoadImageInfo takes a picture from a file
' path, a clipboard bitmap or an existing ImageInfo. It keeps a PNG base copy in a temp file and a
' grayscale ImageInfo, and derives an image number from the display name. SignNameInfo and
' DocWordData are small records that pair a sign with a name or word. The DocRange part builds the
' application, specification and claim item range lists of a Word window on first access and
' caches them. GetFontInfo reads one of those lists to report the font at the end of a claim or
' specification text.
Imports PatStoryCW.clsPatStory_Common_CW_BL
Imports PatStoryCW.clsPatStory_DocCommon_CW
Imports System.Drawing
Imports System.Text.RegularExpressions

Partial Public Class clsPatStoryCW_BL
    ''' <summary>
    ''' Every constructor leaves m_tmpBase and m_img set. The file-path and clipboard constructors
    ''' both go through SetInit(Bitmap, ...), so both get the same transparency-to-white PNG base
    ''' and the same grayscale ImageInfo.
    ''' </summary>
    Public Class LoadImageInfo
        Private m_strDisplayName As String
        ''' <summary>
        ''' This field always holds the value as stored by the No setter, with leading zeros already
        ''' removed. GetImageNo also writes it through that setter.
        ''' </summary>
        Private m_strNo As String = ""
        ''' <summary>
        ''' In the bitmap paths this is a new temp PNG written here. In SetInit(ImageInfo) it wraps
        ''' the file name the given ImageInfo already uses.
        ''' </summary>
        Private m_tmpBase As clsUtil_CW.TempFile = Nothing
        Private m_img As clsPatStory_DocCommon_CW.ImageInfo = Nothing
        Private m_blnDefaultCheck As Boolean = True
        Private m_strDocID As String = ""

        Public Sub New(strFile As String, Optional strDocID As String = "", Optional strDisplayName As String = "", Optional strNo As String = "", Optional blnSetDefaultNo As Boolean = True)
            SetInit(strFile, strDocID, strDisplayName, strNo, blnSetDefaultNo)
        End Sub

        Public Sub New(img As clsPatStory_DocCommon_CW.ImageInfo, Optional strDocID As String = "")
            SetInit(img, strDocID)
        End Sub

        ''' <summary>
        ''' A clipboard bitmap has no file name, so an empty display name is replaced by the fixed
        ''' label. GetImageNo then runs on that label, unless strNo or blnSetDefaultNo says
        ''' otherwise.
        ''' </summary>
        Public Sub New(bmpOrg As Bitmap, Optional strDocID As String = "", Optional strDisplayName As String = "", Optional strNo As String = "", Optional blnSetDefaultNo As Boolean = True)
            If strDisplayName = "" Then
                strDisplayName = "剪贴板数据"
            End If

            SetInit(bmpOrg, strDocID, strDisplayName, strNo, blnSetDefaultNo)
        End Sub

        ''' <summary>
        ''' Builds the cropped copy of an existing entry. DocID and display name come from liiRef,
        ''' but No is not copied, so it stays "" and DefaultCheck stays True. bmpOrg is saved as PNG
        ''' without the white-background conversion, and img is copied rather than shared.
        ''' </summary>
        Public Sub New(bmpOrg As Bitmap, liiRef As LoadImageInfo, img As clsPatStory_DocCommon_CW.ImageInfo)
            m_strDocID = liiRef.DocID
            Dim strDisplayName As String = liiRef.DisplayName
            ' The pattern is anchored at the end of the string, so the "(剪切)" suffix is added only
            ' once. Cropping "a.png(剪切)" again keeps that name unchanged. The "" & prefix turns a
            ' Nothing name into "" before matching.
            If Not Regex.IsMatch("" & strDisplayName, Regex.Escape("(剪切)") & "$") Then
                strDisplayName = strDisplayName & "(剪切)"
            End If

            m_strDisplayName = strDisplayName

            m_tmpBase = New clsUtil_CW.TempFile("", False)
            bmpOrg.Save(m_tmpBase.FileName, Imaging.ImageFormat.Png)
            m_img = img.Copy(False)

        End Sub

        Public Property DisplayName As String
            Get
                Return m_strDisplayName
            End Get
            Set(value As String)
                m_strDisplayName = value
            End Set
        End Property

        Public Property No As String
            Get
                Return m_strNo
            End Get

            Set(value As String)
                ' Strips all leading zeros from the assigned value. For example "007" becomes "7",
                ' "0012A" becomes "12A", "0" becomes "", and Nothing becomes "".
                m_strNo = Regex.Replace("" & value, "^0+", "")

            End Set
        End Property
        ''' <summary>
        ''' Passes the stored number to GetNumPartOfImageNo and returns its integer result. strSubNo
        ''' is a local placeholder, and nothing outside the call ever reads it.
        ''' </summary>
        Public ReadOnly Property NumPartOfNo As Integer
            Get
                Dim strNo As String = m_strNo
                Dim strSubNo As String = ""
                Return clsPatStory_DocCommon_CW.GetNumPartOfImageNo(strNo, strSubNo)
            End Get
        End Property

        Public Property DefaultCheck As Boolean
            Get
                Return m_blnDefaultCheck
            End Get
            Set(value As Boolean)
                m_blnDefaultCheck = value
            End Set
        End Property

        Public ReadOnly Property BaseTempImage As clsUtil_CW.TempFile
            Get
                Return m_tmpBase
            End Get
        End Property

        Public Property Image As clsPatStory_DocCommon_CW.ImageInfo
            Get
                Return m_img
            End Get
            Set(value As clsPatStory_DocCommon_CW.ImageInfo)
                m_img = value
            End Set
        End Property
        Public Property DocID As String
            Get
                Return m_strDocID
            End Get
            Set(value As String)
                m_strDocID = value
            End Set
        End Property

        ''' <summary>
        ''' Splits the name into a stem and a trailing number part, then shortens only the stem. For
        ''' "scan12.png" the extension has no digits, so the regex takes the digits before it plus
        ''' the extension, giving "12.png" with stem "scan". For "fig.12" the extension ".12" itself
        ''' is the number part. A name with no extension matches an empty string, so it gets no
        ''' number part.
        ''' </summary>
        Public Function GetEllipsisDisplayName(intMaxWidth As Integer, fnt As Font, Optional blnShowFileNameOnly As Boolean = True) As String
            Dim intTxtWidth As Integer
            Dim intCnt As Integer
            Dim strExt As String = ""
            Dim strShowText As String = ""
            Dim strTargetName As String
            Dim strNo As String = ""
            strExt = System.IO.Path.GetExtension(m_strDisplayName)

            If blnShowFileNameOnly Then
                strTargetName = System.IO.Path.GetFileName(m_strDisplayName)
            Else
                strTargetName = m_strDisplayName
            End If

            If Regex.IsMatch("" & strExt, "\d+$") Then
                strNo = strExt
            Else
                Dim m As Match = Regex.Match("" & strTargetName, "\d*" & Regex.Escape(strExt))
                If m.Success Then
                    strNo = "" & m.Value
                End If
            End If

            Dim strText As String = strTargetName
            If strNo <> "" Then
                ' Only an occurrence at the very end is removed. With "scan12.png" and strNo
                ' "12.png", strText becomes "scan".
                strText = Regex.Replace("" & strText, Regex.Escape(strNo) & "$", "")
            End If
            strShowText = strText & strNo

            ' The bitmap only serves as a Graphics surface for MeasureString; it is never drawn on
            ' or returned. A non-positive intMaxWidth makes the Bitmap constructor throw.
            Using bmp As New Bitmap(intMaxWidth * 2, 100)
                ' Each pass drops one more character from the stem. If nothing fits, the last
                ' attempt (one character + "..." + number) is returned. An empty stem skips the
                ' loop and returns the number part alone.
                For intCnt = 0 To strText.Length - 1
                    If intCnt = 0 Then
                        strShowText = strText
                    Else
                        ' Example: with strText "abcdef" and intCnt 2, the candidate becomes
                        ' "abcd..." and then has the number part appended.
                        strShowText = Left(strText, strText.Length - intCnt) & "..."
                    End If

                    strShowText = strShowText & strNo
                    Using g As Graphics = Graphics.FromImage(bmp)
                        Dim szText As SizeF = g.MeasureString(strShowText, fnt)
                        ' Rounds up before comparing, so text measuring 99.2 pixels counts as 100
                        ' against intMaxWidth.
                        intTxtWidth = Math.Ceiling(szText.Width)
                        If intTxtWidth <= intMaxWidth Then
                            Exit For
                        End If
                    End Using
                Next
            End Using

            Return strShowText
        End Function

        ''' <summary>
        ''' The display name defaults to the full path, which GetImageNo then parses. The Bitmap
        ''' opened from the file is disposed once SetInit has written its own temp copies, which
        ''' releases the GDI+ lock on the source file.
        ''' </summary>
        Private Sub SetInit(strFile As String, strDocID As String, strDisplayName As String, strNo As String, blnSetDefaultNo As Boolean)
            If strDisplayName = "" Then
                strDisplayName = strFile
            End If
            Using bitmap As New Bitmap(strFile)
                SetInit(bitmap, strDocID, strDisplayName, strNo, blnSetDefaultNo)
            End Using
        End Sub
        ''' <summary>
        ''' Used for an image already held as ImageInfo. It sets neither DisplayName nor No. It
        ''' writes no new file, and the base TempFile points at the ImageInfo's own temp file name.
        ''' </summary>
        Private Sub SetInit(img As clsPatStory_DocCommon_CW.ImageInfo, strDocID As String)
            m_strDocID = strDocID
            m_tmpBase = New clsUtil_CW.TempFile(img.TempFile.FileName, False)
            m_img = img.Copy(False)
        End Sub
        ''' <summary>
        ''' The order is: the number first, then the white-background PNG base, then a grayscale
        ''' copy saved through SaveTempImage and wrapped in a new ImageInfo. bmpOrg is only read
        ''' here and not disposed, so it stays owned by the caller.
        ''' </summary>
        Private Sub SetInit(bmpOrg As Bitmap, strDocID As String, strDisplayName As String, strNo As String, blnSetDefaultNo As Boolean)
            m_strDocID = strDocID
            m_strDisplayName = strDisplayName
            ' An explicit strNo always wins. The number is derived from the display name only when
            ' strNo is empty and blnSetDefaultNo is True. With an empty strNo and False, No
            ' becomes "".
            If strNo = "" AndAlso blnSetDefaultNo Then
                GetImageNo(strDisplayName)
            Else
                No = strNo
            End If

            Using bmpNew As Bitmap = ConvTransparentToWhite(bmpOrg, False)
                m_tmpBase = New clsUtil_CW.TempFile("", False)
                bmpNew.Save(m_tmpBase.FileName, Imaging.ImageFormat.Png)
                ' bmpNew has bmpOrg's resolution, with Mono's 0 dpi read as 96 (ConvTransparentToWhite).
                Dim tmpFile As clsUtil_CW.TempFile = SaveTempImage(ConvImageToGrayScale(bmpNew, IMAGE_DEFAULT_LEVEL_GRAYSCALE, bmpNew.HorizontalResolution, bmpNew.VerticalResolution))
                m_img = New clsPatStory_DocCommon_CW.ImageInfo(IMAGE_TYPE.Unknown, tmpFile, clsPatStory_DocCommon_CW.ImageInfo.IMAGE_FORMAT_TYPE.Auto, 70, True)
            End Using
        End Sub
        ''' <summary>
        ''' Looks for a trailing run in the file name without extension. The run must start with a
        ''' digit or one of the kanji numerals 一 to 十, and may continue with letters, digits, dots,
        ''' brackets and dash variants up to the end. For example "fig12-1.png" gives "12-1" and
        ''' "image007.png" gives "007". The dash variants are unified to "-" and the text goes
        ''' through ConvNarrowChar; the No setter then turns "007" into "7". With no match, No
        ''' becomes "".
        ''' </summary>
        Private Sub GetImageNo(strFile As String)
            Dim strNo As String = ""
            Dim m As Match = Regex.Match("" & System.IO.Path.GetFileNameWithoutExtension(strFile), "[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*$")
            If m.Success Then
                strNo = Regex.Replace("" & m.Value, "[\-‐－―ーｰ]", "-")
                strNo = clsUtil_CW.ConvNarrowChar(strNo)
            End If
            No = strNo

        End Sub

        ''' <summary>
        ''' Only the display angle stored on the ImageInfo changes. The base temp PNG in m_tmpBase
        ''' is not rewritten.
        ''' </summary>
        Public Sub RotateImage(rot As IMAGE_ROTATION)
            m_img.RotateDisplayAngle(rot)
        End Sub

    End Class

    ''' <summary>
    ''' Pairs a sign with a name and collects the distinct original sign names and document IDs
    ''' linked to it. Empty strings are never added, so a constructor call that leaves the optional
    ''' arguments at "" starts with empty lists.
    ''' </summary>
    Public Class SignNameInfo
        Private m_strSign As String
        Private m_strName As String
        Private m_lstOriginalSignName As New List(Of String)
        Private m_lstDocID As New List(Of String)
        Public Sub New(strSign As String, strName As String, Optional strOriginalSignName As String = "", Optional strDocID As String = "")
            m_strSign = strSign
            m_strName = strName
            AddOriginalSignName(strOriginalSignName)
            AddTargetDocID(strDocID)
        End Sub

        Public ReadOnly Property Sign As String
            Get
                Return m_strSign
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return m_strName
            End Get
        End Property

        ''' <summary>
        ''' 名称がパターンを含むか
        ''' </summary>
        Public Function ContainName(strPtn As String) As Boolean
            ' strPtn is used as a regular expression, not as literal text, so a caller matching
            ' plain text must escape it first. A Nothing name is matched as "".
            Return Regex.IsMatch("" & m_strName, strPtn)
        End Function

        ''' <summary>
        ''' The list object itself is returned, so items added through it do not pass the
        ''' empty-string and duplicate checks in AddOriginalSignName.
        ''' </summary>
        Public ReadOnly Property OriginalSignNameList As List(Of String)
            Get
                Return m_lstOriginalSignName
            End Get
        End Property

        Public ReadOnly Property TargetDocIDList As List(Of String)
            Get
                Return m_lstDocID
            End Get
        End Property

        Public Sub AddOriginalSignName(strOriginalSignName As String)
            ' List.Contains compares with the default string equality, so names differing only in
            ' letter case or width are both kept.
            If strOriginalSignName <> "" AndAlso Not m_lstOriginalSignName.Contains(strOriginalSignName) Then
                m_lstOriginalSignName.Add(strOriginalSignName)
            End If
        End Sub

        Public Sub AddTargetDocID(strDocID As String)
            If strDocID <> "" AndAlso Not m_lstDocID.Contains(strDocID) Then
                m_lstDocID.Add(strDocID)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Supplies a fixed ISignInfo setting. Every property returns a constant: no hiragana allowed,
    ''' a start with an alphabet letter allowed, and zero for every length and repeat value.
    ''' </summary>
    Public Class FirstSampleSignName
        Implements clsPatStory_Common_CW_BL.ISignInfo

        Public Sub New()
        End Sub

        Public ReadOnly Property AllowHiragana As Boolean Implements ISignInfo.AllowHiragana
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property AllowStartAlpha As Boolean Implements ISignInfo.AllowStartAlpha
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property HiraganaMaxLength As Integer Implements ISignInfo.HiraganaMaxLength
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property HiraganaRepeat As Integer Implements ISignInfo.HiraganaRepeat
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property NameMaxLength As Integer Implements ISignInfo.NameMaxLength
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Stores a word, an optional sign and an occurrence count. Two entries count as the same word
    ''' only when both word and sign are equal, and AddCount adds to the count.
    ''' </summary>
    Public Class DocWordData
        Private m_strWord As String = ""
        Private m_strSign As String = ""
        Private m_intCnt As Integer = 0
        Public Sub New(strWord As String, intCnt As Integer, Optional strSign As String = "")
            m_strWord = strWord
            m_intCnt = intCnt
            m_strSign = strSign
        End Sub
        Public Property Word As String
            Get
                Return m_strWord
            End Get
            Set(value As String)
                m_strWord = value
            End Set
        End Property
        Public Property Sign As String
            Get
                Return m_strSign
            End Get
            Set(value As String)
                m_strSign = value
            End Set
        End Property

        Public ReadOnly Property WordCount As Integer
            Get
                Return m_intCnt
            End Get
        End Property

        Public Function IsSameWord(odw As DocWordData) As Boolean
            ' Uses VB string "=", under which Nothing and "" compare equal. So a word created
            ' without a sign matches one whose sign is Nothing.
            Return (odw.Word = m_strWord AndAlso odw.Sign = m_strSign)
        End Function

        Public Sub AddCount(intAdd As Integer)
            ' intAdd is added unchecked in sign, so a negative value lowers the count.
            m_intCnt += intAdd
        End Sub

        ''' <summary>
        ''' 同じ符号かどうか
        ''' </summary>
        Public Function CompareSign(odw As DocWordData) As Boolean
            Return (odw.Sign = m_strSign)
        End Function
    End Class

    Partial Public Class DocRange
        Private m_oWin As Microsoft.Office.Interop.Word.Window
        Private m_app As ApplicationData
        Private m_spe As SpecificationData
        Private m_clm As ClaimData
        Private m_smr As SummaryData


        ''' <summary>
        ''' These three lists stay Nothing until their property is first read. From then on the
        ''' cached list is returned without searching the document again.
        ''' </summary>
        Private m_lstAppItemRng As List(Of ItemRangeInfo)
        Private m_lstSpecItemRng As List(Of ItemRangeInfo)
        Private m_lstClaimNoRng As List(Of ItemRangeInfo)

        Public ReadOnly Property ApplicationDocData As ApplicationData
            Get
                Return m_app

            End Get
        End Property

        Public ReadOnly Property SpecificationDocData As SpecificationData
            Get
                Return m_spe
            End Get
        End Property

        Public ReadOnly Property ClaimDocData As ClaimData
            Get
                Return m_clm

            End Get
        End Property

        Public ReadOnly Property SummaryDocData As SummaryData
            Get
                Return m_smr

            End Get
        End Property

        Public ReadOnly Property TokuJitsuType As TOKU_JITSU_TYPE
            Get
                Return m_typTJ
            End Get
        End Property

        ''' <summary>
        ''' If no application data exists, this returns Nothing and caches nothing, so the check
        ''' repeats on every read. If the APPLICATION range is missing, it caches and returns an
        ''' empty list. For each item row the keywords are tried in order, and the first one that
        ''' AddIndexList finds ends the search for that row.
        ''' </summary>
        Public ReadOnly Property AppItemRangeList As List(Of ItemRangeInfo)
            Get
                If m_lstAppItemRng Is Nothing Then
                    If m_app Is Nothing Then
                        Return m_lstAppItemRng
                    End If

                    m_lstAppItemRng = New List(Of ItemRangeInfo)
                    Dim rngApp As Microsoft.Office.Interop.Word.Range = GetDocRange("APPLICATION", ItemRangeInfo.RANGE_TYPE.Text, False, False, TOKU_JITSU_TYPE.None, Nothing)
                    If rngApp Is Nothing Then
                        Return m_lstAppItemRng
                    End If

                    Dim lstIndex As New List(Of ItemIndexInfo)

                    Dim arrAppDataRow As DataRow() = (From o As DataRow In m_dtDocItem Where o("ID") = clsPatStory_DocCommon_CW.ID_APPLICATION).ToArray
                    For Each rowApp As DataRow In arrAppDataRow
                        Dim strAppID As String = CType(rowApp("ID"), String)

                        Dim arrAppKeywordRow As DataRow() = (From o As DataRow In m_dtDocKeyword Where o("ID") = strAppID).ToArray
                        For Each rowKeyword As DataRow In arrAppKeywordRow
                            Dim strKeyword As String = CType(rowKeyword("KEYWORD"), String)
                            Dim iid As ItemIndexInfo = AddIndexList(strAppID, strKeyword, rngApp, lstIndex, False, -1)
                            If iid IsNot Nothing Then
                                Exit For
                            End If
                        Next
                    Next

                    AddRangeList(lstIndex, rngApp, m_lstAppItemRng)

                End If
                Return m_lstAppItemRng
            End Get
        End Property

        ''' <summary>
        ''' Unlike the application and claim lists, the list is created before the data check. So
        ''' this property returns an empty list rather than Nothing when no specification data
        ''' exists.
        ''' </summary>
        Public ReadOnly Property SpecItemRangeList As List(Of ItemRangeInfo)
            Get
                If m_lstSpecItemRng Is Nothing Then
                    m_lstSpecItemRng = New List(Of ItemRangeInfo)
                    If m_spe Is Nothing Then
                        Return m_lstSpecItemRng
                    End If
                    Dim rngSpec As Microsoft.Office.Interop.Word.Range = GetDocRange("SPECIFICATION", ItemRangeInfo.RANGE_TYPE.All, False, False, TOKU_JITSU_TYPE.None, Nothing)
                    If rngSpec Is Nothing Then
                        Return m_lstSpecItemRng
                    End If

                    Dim lstIndex As New List(Of ItemIndexInfo)

                    ' Only leaf items with no children, plus the bibliography item, are searched
                    ' by name. The search covers the whole specification range, using
                    ' RANGE_TYPE.All rather than Text.
                    Dim lstSpeTarget As IEnumerable(Of PSItemData) = From o As PSItemData In m_spe.SpecificationItemList Where o.ChildItemList.Count = 0 OrElse o.ID = clsPatStory_DocCommon_CW.ID_BIBLIOGRAPHY
                    For Each itm As PSItemData In lstSpeTarget
                        AddIndexList(itm.ID, itm.ItemName, rngSpec, lstIndex, True, -1)
                    Next
                    AddRangeList(lstIndex, rngSpec, m_lstSpecItemRng)
                End If

                Return m_lstSpecItemRng
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no claim data exists, and an empty cached list when the CLAIM range
        ''' is missing. That is why GetFontInfo wraps this property in If(...).
        ''' </summary>
        Public ReadOnly Property ClaimNoRangeList As List(Of ItemRangeInfo)
            Get
                If m_lstClaimNoRng Is Nothing Then
                    If m_clm Is Nothing Then
                        Return m_lstClaimNoRng
                    End If
                    m_lstClaimNoRng = New List(Of ItemRangeInfo)
                    Dim rngClaim As Microsoft.Office.Interop.Word.Range = GetDocRange("CLAIM", ItemRangeInfo.RANGE_TYPE.Text, False, False, TOKU_JITSU_TYPE.None, Nothing)
                    If rngClaim Is Nothing Then
                        Return m_lstClaimNoRng
                    End If

                    Dim lstIndex As New List(Of ItemIndexInfo)

                    Dim iiiPrev As ItemIndexInfo = Nothing
                    For i As Integer = 0 To m_clm.ClaimList.Count - 1
                        Dim clmData As PSItemData = m_clm.ClaimList(i)
                        ' Each claim is searched in a copy of the claim range. After the first
                        ' claim, the copy starts just past the name of the last claim found, so
                        ' claims are matched in document order. For example, if claim 1's name
                        ' starts at 100 and is 6 characters long, claim 2 is searched from 106 to
                        ' the end. A claim that is not found leaves iiiPrev unchanged, so the next
                        ' claim searches from the same point.
                        Dim rngClaimNo As Microsoft.Office.Interop.Word.Range = rngClaim.Duplicate
                        If i > 0 AndAlso iiiPrev IsNot Nothing Then
                            rngClaimNo.SetRange(iiiPrev.RangeIndex + iiiPrev.ItemName.Length, rngClaim.End)
                        End If
                        Dim iii As ItemIndexInfo = AddIndexList(clmData.No, clmData.ItemName, rngClaimNo, lstIndex, False, clmData.Number)
                        If iii IsNot Nothing Then
                            iiiPrev = iii
                        End If
                    Next


                    AddRangeList(lstIndex, rngClaim, m_lstClaimNoRng)
                End If

                Return m_lstClaimNoRng
            End Get
        End Property

        Public ReadOnly Property ALLDocRng As List(Of ItemRangeInfo)
            Get
                Return m_lstDocRng
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Inserts a backslash before every "-". The loop runs from the last match to the first, so
    ''' each insertion does not shift the stored indexes of the matches before it. For example,
    ''' "a-b-c" has matches at 3 and 1 and becomes "a\-b\-c". A Nothing input has no matches and
    ''' comes back as Nothing.
    ''' </summary>
    Public Shared Function Escape_minus(strWordPtn As String) As String

        Dim mc As MatchCollection = Regex.Matches("" & strWordPtn, "-")

        For i As Integer = mc.Count - 1 To 0 Step -1
            Dim idx As Integer
            Dim m As Match = mc(i)
            idx = m.Index
            strWordPtn = strWordPtn.Insert(idx, "\")
        Next

        Return strWordPtn
    End Function


    ''' <summary>
    ''' Returns the font name and sets sglFonSize from the last character of a chosen text range.
    ''' For "CLAIM", the first claim with a text range is preferred and the specification items are
    ''' the fallback; for any other ID the order is reversed. An empty ID, or no usable range,
    ''' returns "" and leaves sglFonSize as the caller passed it.
    ''' </summary>
    Public Shared Function GetFontInfo(oWin As Microsoft.Office.Interop.Word.Window, strTargetID As String, ByRef sglFonSize As Single) As String
        Dim strFntName As String = ""
        If strTargetID = "" Then
            Return strFntName
        End If

        Dim doc As New DocRange(oWin, False)
        If doc Is Nothing Then
            Return strFntName
        End If

        doc = New DocRange(oWin, False)
        ' ClaimNoRangeList can be Nothing, so an empty list is substituted. SpecItemRangeList is
        ' always a list, so it needs no substitute.
        Dim lstClmRng As List(Of ItemRangeInfo) = If(doc.ClaimNoRangeList, New List(Of ItemRangeInfo))
        Dim lstSpecItmRng As List(Of ItemRangeInfo) = doc.SpecItemRangeList

        Dim objRng As Microsoft.Office.Interop.Word.Range = Nothing

        If strTargetID = "CLAIM" Then
            If lstClmRng.Count > 0 Then
                For Each iiClm As ItemRangeInfo In lstClmRng
                    If iiClm.TextRange IsNot Nothing Then
                        objRng = iiClm.TextRange.Duplicate
                        Exit For
                    End If

                Next
            End If

            If objRng Is Nothing Then
                ' Specification items are scanned from last to first. Only a text of more than one
                ' character is accepted.
                For i As Integer = lstSpecItmRng.Count - 1 To 0 Step -1
                    Dim iiSpe As ItemRangeInfo = lstSpecItmRng(i)
                    If iiSpe.TextRange IsNot Nothing AndAlso iiSpe.TextRange.Text.Length > 1 Then
                        objRng = iiSpe.TextRange.Duplicate
                        Exit For
                    End If
                Next

            End If

        Else
            For i As Integer = lstSpecItmRng.Count - 1 To 0 Step -1
                Dim iiSpe As ItemRangeInfo = lstSpecItmRng(i)
                If iiSpe.TextRange IsNot Nothing AndAlso iiSpe.TextRange.Text.Length > 1 Then
                    objRng = iiSpe.TextRange.Duplicate
                    Exit For
                End If
            Next
            If objRng Is Nothing Then
                For Each iiClm As ItemRangeInfo In lstClmRng
                    If iiClm.TextRange IsNot Nothing Then
                        objRng = iiClm.TextRange.Duplicate
                        Exit For
                    End If
                Next
            End If
        End If

        If objRng Is Nothing Then
            Return strFntName
        End If
        ' Narrows the range to its final character, so the name and size come from one character
        ' and not from a span with mixed formatting.
        objRng.SetRange(objRng.End - 1, objRng.End)
        strFntName = objRng.Font.Name
        sglFonSize = objRng.Font.Size

        Return strFntName

    End Function
End Class

' Defines the data types nested in clsPatStory_Common_CW_BL for figure reference signs and figure
' images. SignWord splits a sign into a leading number and the rest, and it collects the original
' texts merged into it. FigureSignAreas ties a sign to its rectangles and to keyword and exclusion
' lists, which are stored as single-space-separated strings. PatentDocSign holds a sign's display
' name and colours; its default colours follow the shared UseTransBackColor flag, the Warning flag
' and whether a name is present. PatentDocImage owns a temporary image file, plus its rotation
' angle, margins and tip-font settings. It converts rectangles between rotated and unrotated
' coordinates, and disposing it disposes both the temp file and OriginalImage.
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions

Partial Public Class clsPatStory_Common_CW_BL


#Region "SignWord"

    ''' <summary>
    ''' 図形の符号と説明のペア
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SignWord

        ''' <summary>
        ''' Trim turns Nothing into an empty string, so both fields are never Nothing. The regex
        ''' splits the sign into its leading digits and the remainder. For example, "12a" gives
        ''' SignNo 12, SignSub "a" and StartNumber. "A" does not match, so it falls through to the
        ''' block below.
        ''' </summary>
        Public Sub New(ByVal strWord As String, ByVal strSign As String)
            m_strWord = Trim(strWord)
            m_strSign = Trim(strSign)
            ' The "" & prefix guards Regex.Matches against a Nothing input. \d matches any Unicode
            ' decimal digit, including full-width ones, and the digits pass through
            ' clsUtil_CW.ConvNarrowChar before parsing.
            Dim mths As MatchCollection = Regex.Matches("" & m_strSign, "^(\d+)(.*)$")
            If mths.Count > 0 Then
                Dim mth1 As Match = mths(0)
                Dim strNo As String = "" & mth1.Groups(1).Value
                ' TryParse fails on overflow, for example on twenty digits. It then leaves 0, so
                ' -1 is forced here so that the block below treats the sign as non-numeric.
                If Integer.TryParse(clsUtil_CW.ConvNarrowChar(strNo), m_intSignNo) = True Then
                    m_strSignSub = "" & mth1.Groups(2).Value
                    m_sType = SIGN_TYPE.StartNumber
                Else
                    m_intSignNo = -1
                End If
            End If
            ' This catches both a sign with no leading digits (the field initializer's -1 is still
            ' set) and a parse failure. In both cases SignNo is 0 and the whole trimmed sign
            ' becomes SignSub.
            If m_intSignNo < 0 Then
                m_intSignNo = 0
                m_strSignSub = m_strSign
                m_sType = SIGN_TYPE.StartNotNum
            End If
        End Sub

        Private m_strWord As String = ""
        Public ReadOnly Property Word As String
            Get
                Return m_strWord
            End Get
        End Property

        Private m_strSign As String = ""
        Public ReadOnly Property Sign As String
            Get
                Return m_strSign
            End Get
        End Property

        Private m_intSignNo As Integer = -1
        Public ReadOnly Property SignNo As Integer
            Get
                Return m_intSignNo
            End Get
        End Property

        Private m_strSignSub As String = ""
        Public ReadOnly Property SignSub As String
            Get
                Return m_strSignSub
            End Get
        End Property

        Public Enum SIGN_TYPE
            StartNumber
            StartNotNum
        End Enum

        Private m_sType As SIGN_TYPE
        Public ReadOnly Property Type As SIGN_TYPE
            Get
                Return m_sType
            End Get
        End Property

        ''' <summary>
        ''' Starts at 1, so a new pair counts as one occurrence. Callers adjust it through the
        ''' public setter.
        ''' </summary>
        Private m_intCnt As Integer = 1
        Public Property Count As Integer
            Get
                Return m_intCnt
            End Get
            Set(ByVal value As Integer)
                m_intCnt = value
            End Set
        End Property

        Private m_lstOriginalText As New List(Of String)
        Public ReadOnly Property OriginalTextList As List(Of String)
            Get
                Return m_lstOriginalText
            End Get
        End Property

        Private m_lstOriginalWord As New List(Of String)
        Public ReadOnly Property OriginalWordList As List(Of String)
            Get
                Return m_lstOriginalWord
            End Get
        End Property

        Private m_lstOriginalSign As New List(Of String)
        Public ReadOnly Property OriginalSignList As List(Of String)
            Get
                Return m_lstOriginalSign
            End Get
        End Property

        ''' <summary>
        ''' Each argument goes to its own list: strWord to OriginalWordList, strOriginalWord to
        ''' OriginalTextList and strOriginalSign to OriginalSignList. Each list skips an exact
        ''' duplicate and keeps first-seen order.
        ''' </summary>
        Public Sub AddOriginalText(ByVal strWord As String, ByVal strOriginalWord As String, ByVal strOriginalSign As String)
            If m_lstOriginalWord.Contains(strWord) = False Then
                m_lstOriginalWord.Add(strWord)
            End If
            If m_lstOriginalSign.Contains(strOriginalSign) = False Then
                m_lstOriginalSign.Add(strOriginalSign)
            End If
            If m_lstOriginalText.Contains(strOriginalWord) = False Then
                m_lstOriginalText.Add(strOriginalWord)
            End If
        End Sub

    End Class

#End Region


#Region "符号説明範囲"

    ''' <summary>
    ''' 特定の図面において、符号がどの範囲にあるかを管理するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FigureSignAreas

        ''' <summary>
        ''' The single separator used both to normalise KeyWord and ExceptWord and to split them
        ''' back into arrays.
        ''' </summary>
        Public Const KEYWORD_SEPARATOR As String = " "

        ''' <summary>
        ''' With no rectangles passed, the area list starts empty. Rectangles are value types, so
        ''' the list holds its own copies.
        ''' </summary>
        Public Sub New(ByVal strSign As String, ByVal ParamArray arecSignArea() As Rectangle)
            m_strSign = Trim(strSign)
            m_lstSignArea.AddRange(arecSignArea)
        End Sub

        Private m_strSign As String
        Public Property Sign As String
            Get
                Return m_strSign
            End Get
            Set(ByVal value As String)
                ' Trimmed here as in the constructor, so that EqualSign compares against a trimmed
                ' value.
                m_strSign = Trim(value)
            End Set
        End Property

        Private m_strExponent As String = ""
        Public Property Exponent As String
            Get
                Return m_strExponent
            End Get
            Set(ByVal value As String)
                m_strExponent = value
            End Set
        End Property

        Private m_strKeyWord As String = ""
        Public Property KeyWord As String
            Get
                Return m_strKeyWord
            End Get
            Set(ByVal value As String)
                ' After clsUtil_CW.TrimMultiLine, every run of whitespace (spaces, tabs, line
                ' breaks) collapses to one space. For example, "abc\r\n  def" becomes "abc def",
                ' which KeyWords then splits into two entries.
                m_strKeyWord = clsUtil_CW.TrimMultiLine(value)
                m_strKeyWord = Regex.Replace("" & m_strKeyWord, "\s+", KEYWORD_SEPARATOR)
            End Set
        End Property

        Public ReadOnly Property KeyWords As String()
            Get
                ' VB Split of an empty string returns a one-element array holding "", so an empty
                ' KeyWord yields one empty entry, not an empty array.
                Return Split(m_strKeyWord, KEYWORD_SEPARATOR)
            End Get
        End Property

        Private m_strExceptWord As String = ""
        Public Property ExceptWord As String
            Get
                Return m_strExceptWord
            End Get
            Set(ByVal value As String)
                ' Normalised the same way as KeyWord, so that ExceptWords splits on single spaces.
                m_strExceptWord = clsUtil_CW.TrimMultiLine(value)
                m_strExceptWord = Regex.Replace("" & m_strExceptWord, "\s+", KEYWORD_SEPARATOR)
            End Set
        End Property

        Public ReadOnly Property ExceptWords As String()
            Get
                Return Split(m_strExceptWord, KEYWORD_SEPARATOR)
            End Get
        End Property

        Private m_blnSameParaOnCol As Boolean = False
        Public Property SameParaOnCol As Boolean
            Get
                Return m_blnSameParaOnCol
            End Get
            Set(ByVal value As Boolean)
                m_blnSameParaOnCol = value
            End Set
        End Property

        Private m_blnSameParaOnRow As Boolean = False
        Public Property SameParaOnRow As Boolean
            Get
                Return m_blnSameParaOnRow
            End Get
            Set(ByVal value As Boolean)
                m_blnSameParaOnRow = value
            End Set
        End Property

        Private m_strUnit As String = ""
        Public Property Unit As String
            Get
                Return m_strUnit
            End Get
            Set(ByVal value As String)
                m_strUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 1; nothing in this class checks its range.
        ''' </summary>
        Private m_intTargetIndex As Integer = 1
        Public Property TargetIndex As Integer
            Get
                Return m_intTargetIndex
            End Get
            Set(ByVal value As Integer)
                m_intTargetIndex = value
            End Set
        End Property


        Public Enum RANGE_STATUS
            NoRange
            WithIn
            WithOut
        End Enum
        Private m_sta As RANGE_STATUS = RANGE_STATUS.NoRange
        Public Property RangeStatus As RANGE_STATUS
            Get
                ' The getter also writes the field. Once KeyWord is empty, the stored status is
                ' reset to NoRange, and it stays NoRange even if a keyword is set later.
                If m_strKeyWord = "" Then
                    m_sta = RANGE_STATUS.NoRange
                End If
                Return m_sta
            End Get
            Set(ByVal value As RANGE_STATUS)
                m_sta = value
            End Set
        End Property

        Public ReadOnly Property NumberWithExponent As String
            Get
                ' For example, Sign "3.2" with Exponent "5" gives "3.2×１０<sup>5" followed by
                ' TAG_SUP_END. An empty Exponent returns the sign unchanged.
                Dim str As String = m_strSign
                If m_strExponent <> "" Then
                    str = str & "×１０<sup>" & m_strExponent & TAG_SUP_END
                End If
                Return str
            End Get
        End Property

        Public ReadOnly Property NumUnit As String
            Get
                ' Appends the unit in brackets only when Unit is non-empty. For example, "3.2"
                ' with Unit "mm" gives "3.2[mm]".
                Dim str As String = NumberWithExponent
                Select Case Unit
                    Case ""

                    Case Else
                        str = str & "[" & Unit & "]"

                End Select
                Return str
            End Get
        End Property

        Private m_lstSignArea As New List(Of Rectangle)
        Public ReadOnly Property SignAreaList As List(Of Rectangle)
            Get
                Return m_lstSignArea
            End Get
        End Property

        Public Function Copy() As FigureSignAreas
            ' ToArray feeds the constructor, so the copy gets its own rectangle list. Changes to
            ' one list do not affect the other.
            Dim ret As New FigureSignAreas(m_strSign, m_lstSignArea.ToArray)
            ret.Exponent = m_strExponent
            ' Setting RangeStatus before KeyWord is harmless, because the setter only stores the
            ' value. Reading it on the copy applies the same empty-keyword reset as on the
            ' original.
            ret.RangeStatus = m_sta
            ret.Unit = m_strUnit
            ' Re-running the KeyWord and ExceptWord setters re-normalises strings that are already
            ' normalised, so the values come through unchanged.
            ret.KeyWord = m_strKeyWord
            ret.ExceptWord = m_strExceptWord
            ret.SameParaOnCol = m_blnSameParaOnCol
            ret.SameParaOnRow = m_blnSameParaOnRow
            ret.TargetIndex = m_intTargetIndex

            Return ret
        End Function

        Public Function EqualSign(ByVal strSign As String) As Boolean
            ' The argument is not trimmed, although the stored sign is. For example, " 3" does not
            ' equal a stored "3".
            Return (strSign = m_strSign)
        End Function

    End Class

#End Region


#Region "PatentDocSign"

    ''' <remarks>表示色クラス</remarks>
    Public Class PatentDocSign
        Public Const NAME_MAX_WIDTH As Integer = 250
        Public Const SIGN_NAME_GAP As Integer = 2
        Public Shared ReadOnly DEFAULT_FORE_COLOR_NO_TRANS As Color = Color.Black
        Public Shared ReadOnly DEFAULT_BACK_COLOR_NO_TRANS As Color = Color.LemonChiffon
        Public Shared ReadOnly DEFAULT_BACK_COLOR_WARN As Color = Color.FromArgb(&HFF, &HFF, &H40)
        Public Shared ReadOnly DEFAULT_FORE_COLOR_TRANS As Color = Color.DarkRed
        Private Shared ReadOnly DEFAULT_BACK_COLOR_TRANS As Color = Color.Transparent
        Private Const NO_NAME As String = "？"

        ''' <summary>
        ''' The fields are assigned directly, so no change events fire during construction.
        ''' m_strName is set before DefaultBackColor is read, because an empty name selects the
        ''' warning background.
        ''' </summary>
        Public Sub New(ByVal strSign As String, Optional ByVal strName As String = "")
            m_strSign = Trim(strSign)
            m_strName = strName
            m_clrForeColor = DefaultForeColor
            m_clrBackColor = DefaultBackColor
        End Sub

        ''' <summary>
        ''' Shared by every PatentDocSign. Changing it does not recolour existing instances until
        ''' SetDefaultColor runs on each one.
        ''' </summary>
        Private Shared m_blnUseTransBackColor As Boolean = False
        Public Shared Property UseTransBackColor As Boolean
            Get
                Return m_blnUseTransBackColor
            End Get
            Set(ByVal value As Boolean)
                m_blnUseTransBackColor = value
            End Set
        End Property

        Public Event SignChanged(ByVal sender As Object, e As EventArgs)
        Private m_strSign As String
        Public Property Sign As String
            Get
                Return m_strSign
            End Get
            Set(value As String)
                ' Unlike the constructor, this setter does not trim. SignChanged fires only when
                ' the new value differs from the current one.
                Dim blnDiff As Boolean = (m_strSign <> value)
                m_strSign = value
                If blnDiff = True Then
                    RaiseEvent SignChanged(Me, New EventArgs)
                End If
            End Set
        End Property

        '符号のある図面のID
        Public Property ImageID As String = ""

        Public Event NameChanged(ByVal sender As Object, e As EventArgs)
        Private m_strName As String
        Public Property Name As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                ' NameChanged fires only on an actual change. Renaming does not recompute the
                ' default colours, even though an empty name selects the warning background.
                Dim blnDiff As Boolean = (m_strName <> value)
                m_strName = value
                If blnDiff = True Then
                    RaiseEvent NameChanged(Me, New EventArgs)
                End If
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                ' An empty name is shown as the NO_NAME placeholder instead of a blank.
                If m_strName = "" Then
                    Return NO_NAME
                End If
                Return m_strName
            End Get
        End Property

        Private m_blnUsedColor As Boolean = False
        Public Property UsedColor As Boolean
            Get
                Return m_blnUsedColor
            End Get
            Set(ByVal value As Boolean)
                m_blnUsedColor = value
            End Set
        End Property

        Public Event BackColorChanged(ByVal sender As Object, e As EventArgs)
        Private m_clrBackColor As Color
        Public Property BackColor As Color
            Get
                Return m_clrBackColor
            End Get
            Set(ByVal value As Color)

                ' BackColorChanged and ForeColorChanged fire only when the colour really differs.
                ' Setting the same colour again raises nothing.
                Dim blnDiff As Boolean = (m_clrBackColor <> value)
                m_clrBackColor = value
                If blnDiff = True Then
                    RaiseEvent BackColorChanged(Me, New EventArgs)
                End If
            End Set
        End Property

        Public Event ForeColorChanged(ByVal sender As Object, e As EventArgs)
        Private m_clrForeColor As Color
        Public Property ForeColor As Color
            Get
                Return m_clrForeColor
            End Get
            Set(ByVal value As Color)

                Dim blnDiff As Boolean = (m_clrForeColor <> value)
                m_clrForeColor = value
                If blnDiff = True Then
                    RaiseEvent ForeColorChanged(Me, New EventArgs)
                End If
            End Set
        End Property

        Public ReadOnly Property IsDefaultColor As Boolean
            Get
                ' An explicitly used colour never counts as default. Otherwise any of the three
                ' default backgrounds counts, whatever the current warning or transparency state.
                If m_blnUsedColor = True Then
                    Return False
                End If
                ' System.Drawing.Color equality also compares known-colour identity. A
                ' Color.FromArgb value with the same ARGB as LemonChiffon is therefore not treated
                ' as default.
                If m_clrBackColor = DEFAULT_BACK_COLOR_TRANS OrElse
                m_clrBackColor = DEFAULT_BACK_COLOR_NO_TRANS OrElse
                m_clrBackColor = DEFAULT_BACK_COLOR_WARN Then
                    Return True
                End If
                Return False
            End Get
        End Property

        Public ReadOnly Property DefaultBackColor As Color
            Get
                ' The warning background wins over the transparency setting, and an empty name is
                ' treated like a warning.
                If m_blnWarn = True OrElse m_strName = "" Then
                    Return DEFAULT_BACK_COLOR_WARN
                End If
                If m_blnUseTransBackColor = True Then
                    Return DEFAULT_BACK_COLOR_TRANS
                Else
                    Return DEFAULT_BACK_COLOR_NO_TRANS
                End If
            End Get
        End Property

        Public ReadOnly Property DefaultForeColor As Color
            Get
                ' DarkRed is used only for a transparent background without a warning. An unnamed
                ' sign under transparency therefore gets DarkRed text on the warning background.
                If m_blnUseTransBackColor = True AndAlso m_blnWarn = False Then
                    Return DEFAULT_FORE_COLOR_TRANS
                Else
                    Return DEFAULT_FORE_COLOR_NO_TRANS
                End If
            End Get
        End Property

        Private m_blnWarn As Boolean = False
        Public Property Warning As Boolean
            Get
                Return m_blnWarn
            End Get
            Set(ByVal value As Boolean)
                ' The flag is stored before IsDefaultColor and SetDefaultColor run, because
                ' DefaultBackColor reads it. Example: a named sign on LemonChiffon switches to the
                ' warning background when set to True, and back when set to False. A sign with
                ' UsedColor set keeps its colours.
                m_blnWarn = value
                If IsDefaultColor = True Then
                    SetDefaultColor()
                End If
            End Set
        End Property

        Public Shared Function GetTextSize(ByVal strText As String,
                                           ByVal fnt As Font,
                                           Optional ByVal intMaxWidth As Integer = 0) As Size
            ' A max width of 0 means 1000. Height is bounded at 1000, and WordBreak wraps text to
            ' the given width.
            If intMaxWidth = 0 Then
                intMaxWidth = 1000
            End If
            Return TextRenderer.MeasureText(strText,
                                            fnt,
                                            New Size(intMaxWidth, 1000),
                                            TextFormatFlags.WordBreak)
        End Function

        Public Sub SetDefaultColor()
            m_blnUsedColor = False
            ' Goes through the property setters, so ForeColorChanged and BackColorChanged fire
            ' when the defaults differ from the current colours.
            ForeColor = DefaultForeColor
            BackColor = DefaultBackColor
        End Sub

        Public Function Copy() As PatentDocSign
            Dim sgn As New PatentDocSign(Sign, Name)
            sgn.UsedColor = UsedColor
            sgn.BackColor = BackColor
            sgn.ForeColor = ForeColor
            ' Warning is set last. Its setter calls IsDefaultColor, so a copy whose UsedColor is
            ' False and whose background is a default has its colours recomputed from the copied
            ' name and warning. ImageID is not copied.
            sgn.Warning = Warning
            Return sgn
        End Function

    End Class

#End Region

    ''' <summary>
    ''' 図面を管理するためのクラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class PatentDocImage
        Implements IDisposable

        Public Event TipFontSizeChanged As TipFontSizeChangedEventHandler

        Public Sub New(ByVal imgType As IMAGE_TYPE,
                       ByVal strImageNo As String,
                       ByVal strFileID As String,
                       ByVal strFile As String)
            Dim finfo As ImageFormat
            ' The temp file belongs to this image once SetInit gets it. Until then the Catch block
            ' disposes it, so a failed load or save does not leave it behind.
            Dim tmp As New clsUtil_CW.TempFile("", False)
            Try
            ' Both Using blocks dispose the bitmaps before SetInit runs, so the source file is no
            ' longer held open by these bitmaps.
            Using bmp As New Bitmap(strFile)
                Using bmpShr As Bitmap = ShrinkImage(bmp, 0, 0)
                    ' The format comes from the original bitmap, not the shrunk one. Any format
                    ' other than GIF, JPEG or PNG is saved as GIF.
                    finfo = bmp.RawFormat
                    If finfo.Equals(ImageFormat.Gif) Then
                        m_strExt = IMAGE_FILE_EXT_GIF
                    ElseIf finfo.Equals(ImageFormat.Jpeg) Then
                        m_strExt = IMAGE_FILE_EXT_JPG
                    ElseIf finfo.Equals(ImageFormat.Png) Then
                        m_strExt = IMAGE_FILE_EXT_PNG
                    Else
                        finfo = ImageFormat.Gif
                        m_strExt = IMAGE_FILE_EXT_GIF
                    End If
                    bmpShr.Save(tmp.FileName, finfo)
                End Using
            End Using
            Catch
                tmp.Dispose()
                Throw
            End Try
            m_strFileID = strFileID
            SetInit(imgType, strImageNo, tmp, False)
        End Sub

        Public Sub New(ByVal imgType As IMAGE_TYPE,
                       ByVal strImageNo As String,
                       ByVal tmpFile As clsUtil_CW.TempFile,
                       ByVal strLocalFileName As String,
                       Optional ByVal blnForConvertOnly As Boolean = False)
            ' GetExtension keeps the leading dot. For example, "fig1.png" gives ".png" and FileID
            ' "fig1", which LocalFileName joins back into "fig1.png".
            m_strExt = IO.Path.GetExtension(strLocalFileName)
            m_strFileID = IO.Path.GetFileNameWithoutExtension(strLocalFileName)
            SetInit(imgType, strImageNo, tmpFile, blnForConvertOnly)
        End Sub

#Region "Property"

        Public ReadOnly Property ImageType As IMAGE_TYPE
            Get
                Return m_imgType
            End Get
        End Property

        Public ReadOnly Property ImageNo As String
            Get
                Return m_strImageNo
            End Get
        End Property

        Public ReadOnly Property TempFile As clsUtil_CW.TempFile
            Get
                Return m_tmpImage
            End Get
        End Property

        ''' <summary>
        ''' Set by both constructors and the FileID setter; combined with m_strExt in LocalFileName.
        ''' </summary>
        Private m_strFileID As String
        Public ReadOnly Property ImageSize As Size
            Get
                Return m_sizImage
            End Get
        End Property

        Public ReadOnly Property ImageSizeByAngle As Size
            Get
                Select Case m_ang
                    Case IMAGE_ANGLE.Angle90, IMAGE_ANGLE.Angle270
                        ' 90 and 270 degrees swap width and height. For example, 800x600 becomes
                        ' 600x800; 0 and 180 keep the stored size.
                        Return New Size(m_sizImage.Height, m_sizImage.Width)
                    Case Else
                        Return m_sizImage
                End Select
            End Get
        End Property

        Private m_lstFigureSignInfo As New List(Of FigureSignInfo)
        Public ReadOnly Property FigureSignInfoList As List(Of FigureSignInfo)
            Get
                Return m_lstFigureSignInfo
            End Get
        End Property

        ''' <summary>
        ''' Stays 1 unless something else assigns it, since there is no setter.
        ''' </summary>
        Private m_dblDocShrinkRatio As Double = 1
        Public ReadOnly Property DocShrinkRatio As Double
            Get
                Return m_dblDocShrinkRatio
            End Get
        End Property

        Private m_ang As IMAGE_ANGLE = IMAGE_ANGLE.Angle0
        Public Property Angle As IMAGE_ANGLE
            Get
                Return m_ang
            End Get
            Set(ByVal value As IMAGE_ANGLE)
                ' Only stores the angle. The stored size and the temp file are unchanged;
                ' ImageSizeByAngle and the GetImage overloads that pass Angle read it.
                m_ang = value
            End Set
        End Property

        Public Property FileID As String
            Get
                Return m_strFileID
            End Get
            Set(ByVal value As String)
                m_strFileID = value
            End Set
        End Property

        Public ReadOnly Property LocalFileName As String
            Get
                Return m_strFileID & m_strExt
            End Get
        End Property

#End Region

#Region "画像作成用"

        Private m_imgOrg As PatentDocImage = Nothing
        ''' <summary>
        ''' Dispose also disposes the image assigned here, so this instance takes over its lifetime.
        ''' </summary>
        Public Property OriginalImage As PatentDocImage
            Get
                Return m_imgOrg
            End Get
            Set(ByVal value As PatentDocImage)
                m_imgOrg = value
            End Set
        End Property

        ''' <summary>
        ''' The four margins default to 0 and are plain storage; nothing in this class reads them.
        ''' </summary>
        Private m_intTopMargin As Integer = 0
        Public Property TopMargin As Integer
            Get
                Return m_intTopMargin
            End Get
            Set(ByVal value As Integer)
                m_intTopMargin = value
            End Set
        End Property

        Private m_intBottomMargin As Integer = 0
        Public Property BottomMargin As Integer
            Get
                Return m_intBottomMargin
            End Get
            Set(ByVal value As Integer)
                m_intBottomMargin = value
            End Set
        End Property

        Private m_intLeftMargin As Integer = 0
        Public Property LeftMargin As Integer
            Get
                Return m_intLeftMargin
            End Get
            Set(ByVal value As Integer)
                m_intLeftMargin = value
            End Set
        End Property

        Private m_intRightMargin As Integer = 0
        Public Property RightMargin As Integer
            Get
                Return m_intRightMargin
            End Get
            Set(ByVal value As Integer)
                m_intRightMargin = value
            End Set
        End Property

#Region "番号の配置用設定"

        Private Const DEFAULT_TIP_FONT_NAME As String = "SimSun-ExtB"

        Private m_intTipFontSize As Integer = 8
        Public Property TipFontSize As Integer
            Get
                Return m_intTipFontSize
            End Get
            Set(value As Integer)
                ' TipFontSize and TipFontName both raise TipFontSizeChanged, and only on an actual
                ' change.
                If m_intTipFontSize <> value Then
                    m_intTipFontSize = value
                    RaiseEvent TipFontSizeChanged(Me, New EventArgs)
                End If
            End Set
        End Property

        Private m_strTipFontName As String = DEFAULT_TIP_FONT_NAME
        Public Property TipFontName As String
            Get
                Return m_strTipFontName
            End Get
            Set(value As String)
                If m_strTipFontName <> value Then
                    m_strTipFontName = value
                    RaiseEvent TipFontSizeChanged(Me, New EventArgs)
                End If
            End Set
        End Property

#End Region

#End Region

#Region "描画位置指定用"

        ''' <summary>
        ''' Holds the extension used by LocalFileName. The second constructor stores it with a
        ''' leading dot.
        ''' </summary>
        Private m_strExt As String

        Private m_reg As TIP_SORT_REGION = TIP_SORT_REGION.None
        Public Property SortMode As TIP_SORT_REGION
            Get
                Return m_reg
            End Get
            Set(ByVal value As TIP_SORT_REGION)
                m_reg = value
            End Set
        End Property

        Public Shared Sub SetCboTipRegion(ByVal cbo As ComboBox,
                                          Optional ByVal reg As TIP_SORT_REGION = TIP_SORT_REGION.Right)
            ' Binds a two-column table so that SelectedValue returns the TIP_SORT_REGION itself
            ' while the combo box shows the text. When reg is None, the binding's own initial
            ' selection is kept.
            Dim tbl As New DataTable
            tbl.Columns.Add("ID", GetType(TIP_SORT_REGION))
            tbl.Columns.Add("TEXT", GetType(String))
            tbl.Rows.Add(TIP_SORT_REGION.Right, "右边")
            tbl.Rows.Add(TIP_SORT_REGION.Top, "上边")
            tbl.Rows.Add(TIP_SORT_REGION.Left, "左边")
            tbl.Rows.Add(TIP_SORT_REGION.Bottom, "下边")
            tbl.AcceptChanges()
            With cbo
                .DataSource = tbl
                .ValueMember = "ID"
                .DisplayMember = "TEXT"
                If reg <> TIP_SORT_REGION.None Then
                    .SelectedValue = reg
                End If
            End With
        End Sub

        Public Shared Function GetNewAngle(ByVal ang As IMAGE_ANGLE,
                                           ByVal rot As IMAGE_ROTATION) As IMAGE_ANGLE
            ' Sums the underlying integers of the two enums and wraps with Mod 4. VB Mod keeps the
            ' dividend's sign, so a negative sum would stay negative.
            Return (ang + rot) Mod 4
        End Function

        Public Shared Function AngleToRotationFrom0(ByVal ang As IMAGE_ANGLE) As IMAGE_ROTATION
            Select Case ang
                Case IMAGE_ANGLE.Angle90
                    Return IMAGE_ROTATION.Rotate90
                Case IMAGE_ANGLE.Angle180
                    Return IMAGE_ROTATION.Rotate180
                Case IMAGE_ANGLE.Angle270
                    Return IMAGE_ROTATION.Rotate270
                ' Angle0 and any other value map to no rotation.
                Case Else

            End Select
            Return IMAGE_ROTATION.None
        End Function

        Public Shared Function GetNewRectangle(ByVal sizBase As Size,
                                               ByVal recArea As Rectangle,
                                               ByVal rot As IMAGE_ROTATION,
                                               Optional ByVal blnReverse As Boolean = False) As Rectangle
            Dim ang As IMAGE_ANGLE = IMAGE_ANGLE.Angle0
            ' For a 90 or 270 rotation, a half turn is added first so the case below becomes the
            ' opposite quarter turn. That inverts the mapping, while 180 and none are their own
            ' inverses. In reverse, sizBase must be the rotated image's size.
            If blnReverse = True Then
                Select Case rot
                    Case IMAGE_ROTATION.Rotate90, IMAGE_ROTATION.Rotate270
                        ang = GetNewAngle(ang, IMAGE_ROTATION.Rotate180)
                End Select
            End If
            ang = GetNewAngle(ang, rot)
            Dim intX As Integer
            Dim intY As Integer
            Dim intW As Integer
            Dim intH As Integer
            Select Case ang
                ' Example: base 800x600 and rectangle (100,50,40,20) give (50,660,20,40). The
                ' mirrored axis runs along the base width.
                Case IMAGE_ANGLE.Angle270 ' 右上に回転
                    intX = recArea.Y
                    intY = sizBase.Width - recArea.X - recArea.Width
                    intW = recArea.Height
                    intH = recArea.Width
                Case IMAGE_ANGLE.Angle180 ' 反転
                    intX = sizBase.Width - recArea.X - recArea.Width
                    intY = sizBase.Height - recArea.Y - recArea.Height
                    intW = recArea.Width
                    intH = recArea.Height
                ' Example: base 800x600 and rectangle (100,50,40,20) give (530,100,20,40). Passing
                ' that back with sizBase 600x800, Rotate90 and blnReverse lands in the 270 case
                ' and restores (100,50,40,20).
                Case IMAGE_ANGLE.Angle90 ' 左上に回転
                    intX = sizBase.Height - recArea.Y - recArea.Height
                    intY = recArea.X
                    intW = recArea.Height
                    intH = recArea.Width
                Case Else '0° または 不正な角度
                    intX = recArea.X
                    intY = recArea.Y
                    intW = recArea.Width
                    intH = recArea.Height
            End Select
            Return New Rectangle(intX, intY, intW, intH)
        End Function

        Public Function GetImage(ByVal ang As IMAGE_ANGLE,
                                 ByVal ParamArray asgn() As PatentDocSign) As Bitmap
            ' All four overloads forward to a six-argument GetImage. The two that take an explicit
            ' angle pass Nothing and False in the first two positions. The list and rectangle
            ' overloads pass True and use the current Angle.
            Return GetImage(Nothing, False, False, ang, asgn, Nothing)
        End Function

        Public Function GetImage(ByVal ang As IMAGE_ANGLE,
                                 ByVal blnKeepHilight As Boolean,
                                 ByVal ParamArray asgn() As PatentDocSign) As Bitmap
            Return GetImage(Nothing, False, blnKeepHilight, ang, asgn, Nothing)
        End Function

        Public Function GetImage(ByVal lstSign As List(Of PatentDocSign),
                                 ByVal ParamArray asgn() As PatentDocSign) As Bitmap
            Return GetImage(lstSign, True, False, Angle, asgn, Nothing)
        End Function

        Public Function GetImage(ByVal arec() As Rectangle) As Bitmap
            ' Passes an empty sign array instead of Nothing, so the target overload always gets an
            ' array for the sign argument.
            Return GetImage(Nothing, True, False, Angle, New PatentDocSign() {}, arec)
        End Function

#End Region

#Region "IDisposable Support"

        Private m_blnDisposed As Boolean = False
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes repeated calls do nothing, so the temp file and OriginalImage are
            ' disposed at most once through this instance. OriginalImage, being a PatentDocImage,
            ' disposes its own temp file and original in turn.
            If Not m_blnDisposed Then
                If disposing Then
                    If m_tmpImage IsNot Nothing Then
                        m_tmpImage.Dispose()
                    End If
                    If m_imgOrg IsNot Nothing Then
                        m_imgOrg.Dispose()
                    End If
                End If
                m_blnDisposed = True
            End If
        End Sub

#End Region

    End Class

End Class

' Holds the settings for partial word matching, plus enumerations and an interface shared across
' the containing class. The settings class keeps a flag and two allowed unmatched lengths, one for
' the start of a word and one for its end. The constructor and both length setters pass values
' through the same range check, so a length set through these members lies between 1 and
' MAX_LENGTH. The enumerations are plain integer codes, and some of them give a second name to an
' existing value.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports PatStoryCW.clsPatStory_Common_CW_BL

Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class PartialMatchPara

        Public Property ReqUnmatchWordLength() As Boolean
            Get
                Return m_blnReqUnmatchWordLength
            End Get
            Set(ByVal value As Boolean)
                m_blnReqUnmatchWordLength = value
            End Set
        End Property

        Public Property AllowUnmatchTopWordLength() As Integer
            Get
                Return m_intAllowUnmatchTopWordLength
            End Get
            Set(ByVal value As Integer)
                ' An out-of-range value becomes 1 here rather than being clamped to the nearest
                ' bound, and the same holds for the end-length setter below.
                m_intAllowUnmatchTopWordLength = CheckUnmatchWordLength(value)
            End Set
        End Property

        Public Property AllowUnmatchEndWordLength() As Integer
            Get
                Return m_intAllowUnmatchEndWordLength
            End Get
            Set(ByVal value As Integer)
                m_intAllowUnmatchEndWordLength = CheckUnmatchWordLength(value)
            End Set
        End Property

        ''' <summary>
        ''' Returns 1 for anything below 1 or above MAX_LENGTH and returns the value unchanged
        ''' otherwise. For example, 0 gives 1, and MAX_LENGTH + 1 also gives 1, not MAX_LENGTH.
        ''' </summary>
        Private Function CheckUnmatchWordLength(ByVal intLength As Integer) As Integer
            If intLength < 1 OrElse intLength > MAX_LENGTH Then
                Return 1
            Else
                Return intLength
            End If
        End Function

        ''' <summary>
        ''' With no arguments the flag is False and both lengths are 1. Lengths given here go
        ''' through the same check as the setters, so a bad argument also becomes 1.
        ''' </summary>
        Public Sub New(Optional ByVal blnReqUnmatchWordLength As Boolean = False _
                                                                                    , Optional ByVal intAllowUnmatchTopWordLength As Integer = 1 _
                                                                                    , Optional ByVal intAllowUnmatchEndWordLength As Integer = 1)
            m_blnReqUnmatchWordLength = blnReqUnmatchWordLength
            m_intAllowUnmatchTopWordLength = CheckUnmatchWordLength(intAllowUnmatchTopWordLength)
            m_intAllowUnmatchEndWordLength = CheckUnmatchWordLength(intAllowUnmatchEndWordLength)

        End Sub
    End Class

    Public Enum AVAILABLE_WORD_FILE_EXT As Integer
        None = 0
        Doc = 1
        Docx = 2
    End Enum

    Public Enum BIBLIOGRAPHY As Integer
        PatentDoc = 0
        NotPatentDoc = 1
    End Enum

    Public Enum HELP_TYPE As Integer
        Form = 0
        Tips = 1
    End Enum

    Public Enum IMAGE_ANGLE As Integer
        Angle0 = 0
        Angle90 = 1
        Angle180 = 2
        Angle270 = 3
    End Enum

    Public Enum IMAGE_ROTATION As Integer
        None = 0
        Rotate90 = 1
        Rotate180 = 2
        Rotate270 = 3
    End Enum

    ''' <summary>
    ''' Table is 1 and Chem is 2 here, while TABLE_ETC numbers them from 0, so the two enums cannot
    ''' be converted into each other by integer value.
    ''' </summary>
    Public Enum IMAGE_TYPE As Integer
        Figure = 0
        Table = 1
        Chem = 2
        Math = 3
        Math2 = 4
        Unknown = 5
        OtherDoc = 6
    End Enum

    Public Interface ISignInfo
        ReadOnly Property AllowHiragana() As Boolean
        ReadOnly Property AllowStartAlpha() As Boolean
        ReadOnly Property HiraganaMaxLength() As Integer
        ReadOnly Property HiraganaRepeat() As Integer
        ReadOnly Property NameMaxLength() As Integer
    End Interface

    Public Enum SIGN_SAMPLE_TARGET_FIRST_CHAR As Integer
        Any = 0
        NumberOnly = 1
        UpperOnly = 2
        NumberOrUpper = 3
        TestForLCase = 4
    End Enum

    Public Enum SUMMARY As Integer
        Subject = 0
        Method = 1
        SelectFigure = 2
        FormuraOrChemicalFormula = 3
        ''' <summary>
        ''' This shares the value 2 with SelectFigure, so both names compare equal, and converting
        ''' the value back to a name may give either one.
        ''' </summary>
        FigureSelectionFigure = SelectFigure
    End Enum

    Public Enum TABLE_ETC As Integer
        Table = 0
        Chem = 1
        Math = 2
        Math2 = 3
        ''' <summary>
        ''' Other shares 3 with Math2, and the three names below share 0, 1 and 2 with Table, Chem
        ''' and Math, so each value in this enum has two names.
        ''' </summary>
        Other = Math2
        Biao = Table    '表
        Hua = Chem      '化
        Shu = Math      '数
    End Enum

    Public Enum THESAURUS_SEARCH_TYPE As Integer
        First = 0
        Last = 1
        Include = 2
        Exact = 3
    End Enum

End Class

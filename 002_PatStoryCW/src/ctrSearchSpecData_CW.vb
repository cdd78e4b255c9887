' Implements a Word task pane that searches a database of specification example sentences, ranks
' the sentences it gets back and lets the user paste one into the document or open its source text
' and figures in separate dialogs. SetInit must run first: it docks the pane, fills the form
' combos and builds m_strWhere, which SearchExample later sends along with the other criteria.
' SearchExample fills m_dicDocFigInfo before it calls GetImageAnchorInfo for each sentence. The
' figure lookups, m_lstSentenceFigInfo and the right-click menu therefore all reflect the figure
' table of the most recent search. The nested classes score each sentence so that the grid lists
' first the sentences that match more keywords, with those keywords closer together and found more
' often.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Partial Public Class ctrSearchSpecData_CW
    Inherits System.Windows.Forms.UserControl

    Private Const TIP_SEARCH_SPEC As String = "根据输入的关键字进行说明书例文的检索"
    Private Const TIP_IMPORT_SPEC_DATA As String = "把说明书例文数据读入到数据库"
    Private Const TIP_SHOW_DOC_FORM As String = "点击显示此文献检索位置的前后内容"
    Private Const TIP_PASTE_EXAMPLE As String = "双击把此例文反应到本文"
    Private Const LABEL_COUNT As String = "检索{0}件"
    Private Const IMAGE_NO_DELIMITER As String = vbTab
    Private Const SEARCH_APP_HISTORY_XML As String = "hist_app.xml"
    Private Const SEARCH_NAME_HISTORY_XML As String = "hist_name.xml"
    Private Const SEARCH_APPLICANT_HISTORY_XML As String = "hist_applicant.xml"
    Private Const SEARCH_INVENTOR_HISTORY_XML As String = "hist_inventor.xml"
    Private Const SEARCH_SEIRI_NO_HISTORY_XML As String = "hist_seirino.xml"
    Private Const SEARCH_IPC_HISTORY_XML As String = "hist_ipc.xml"
    Private Const DATE_FMT As String = "yyyyMMdd"
    Private Const TAG_PTN As String = "<[^>]+>"

    ''' <summary>
    ''' Word window the pane is attached to. It is also the target of every paste and every database
    ''' request this control makes.
    ''' </summary>
    Public m_oWin As Microsoft.Office.Interop.Word.Window = Nothing
    ''' <summary>
    ''' Stays False while SetInit fills the controls, so the radio-button and combo change handlers
    ''' skip their work during setup. SetInit's Finally block sets it to True.
    ''' </summary>
    Private m_blnInitalized As Boolean = False
    Private m_strParagraph As String
    ''' <summary>
    ''' True while SearchExample rebuilds the grid. The grid click handlers return early during that
    ''' time so they never read half-filled rows.
    ''' </summary>
    Private m_blnSearching As Boolean = False
    ''' <summary>
    ''' Built once in SetInit from the form rows whose GET_EXAMPLE flag is true, and sent as
    ''' ALL_ITEM_SQL with every search.
    ''' </summary>
    Private m_strWhere As String = ""
    ''' <summary>
    ''' Both dialogs are created on first use and created again after clsUtil_CW.IsFormClosed
    ''' reports them closed; while open, a single instance of each is reused.
    ''' </summary>
    Private m_dlgSpecData As dlgSpecDataCW
    Private m_dlgSpecImageData As dlgSpecImageDataCW
    Private m_lstImageNo As New List(Of String)
    ''' <summary>
    ''' One keyword history per search combo, each stored under its own XML file name. AddHistory
    ''' and SetCboHistory always pair each history with the same combo.
    ''' </summary>
    Private m_objHist_App As New clsPatStory_Common_CW_BL.SearchKeyWordHistory(SEARCH_APP_HISTORY_XML, True)
    Private m_objHist_Name As New clsPatStory_Common_CW_BL.SearchKeyWordHistory(SEARCH_NAME_HISTORY_XML, False)
    Private m_objHist_Applicant As New clsPatStory_Common_CW_BL.SearchKeyWordHistory(SEARCH_APPLICANT_HISTORY_XML, False)
    Private m_objHist_Inventor As New clsPatStory_Common_CW_BL.SearchKeyWordHistory(SEARCH_INVENTOR_HISTORY_XML, False)
    Private m_objHist_SeiriNo As New clsPatStory_Common_CW_BL.SearchKeyWordHistory(SEARCH_SEIRI_NO_HISTORY_XML, False)
    Private m_objHist_IPC As New clsPatStory_Common_CW_BL.SearchKeyWordHistory(SEARCH_IPC_HISTORY_XML, False)

    ''' <summary>
    ''' Maps each header ID to that document's figures as (IMG_NO, image path) pairs. SearchExample
    ''' adds them in SignNumSortKey order, and GetImageAnchorInfo relies on that order when it
    ''' expands figure ranges by list position.
    ''' </summary>
    Private m_dicDocFigInfo As New Dictionary(Of Integer, List(Of KeyValuePair(Of String, String)))
    ''' <summary>
    ''' Maps each header ID to the first SRC_FILE value seen for it among the current results.
    ''' </summary>
    Private m_dicDocSourceInfo As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Figure numbers referenced by each result sentence, identified by header, item, paragraph and
    ''' sentence. An entry exists only when the sentence contains at least one figure reference, and
    ''' its number list can still be empty if none of those numbers exist in the document's figures.
    ''' </summary>
    Private m_lstSentenceFigInfo As New List(Of SentenceFigInfo)
    ''' <summary>
    ''' Highlight colours, created fresh on each search. Every keyword of the search is registered
    ''' with them, and the spec-data dialog receives them.
    ''' </summary>
    Private m_htc As clsPatStory_Common_CW_BL.HilightTextColor
    ''' <summary>
    ''' Database path returned by the last search. The image folder used by ShowImageData and
    ''' SearchExample is derived from it.
    ''' </summary>
    Private m_strDBPath As String = ""

    ''' <summary>
    ''' Wraps the Word window handle and is passed as the owner when the dialogs are shown.
    ''' </summary>
    Private m_wWin As clsPatStoryCW_BL.WordWindow = Nothing
    Private m_rbn As rbnCW
    Private m_doc As Microsoft.Office.Tools.Word.Document = Nothing
    ''' <summary>
    ''' Read-only record that ties one result sentence (header, item, paragraph and sentence) to the
    ''' figure numbers found in its text. The list is stored by reference as passed in.
    ''' </summary>
    Public Class SentenceFigInfo
        Private m_intHeaderID As Integer
        Private m_strItemID As String
        Private m_intParagraph As Integer
        Private m_intSentence As Integer
        Private m_lstFigNo As New List(Of String)

        Public Sub New(intHeaderID As Integer, strItemID As String, intParagraph As Integer, intSentence As Integer, lstFigNo As List(Of String))
            m_intHeaderID = intHeaderID
            m_strItemID = strItemID
            m_intParagraph = intParagraph
            m_intSentence = intSentence
            m_lstFigNo = lstFigNo
        End Sub

        Public ReadOnly Property HeaderID As Integer
            Get
                Return m_intHeaderID
            End Get
        End Property

        Public ReadOnly Property ItemID As String
            Get
                Return m_strItemID
            End Get
        End Property

        Public ReadOnly Property Paragraph As Integer
            Get
                Return m_intParagraph
            End Get
        End Property

        Public ReadOnly Property Sentence As Integer
            Get
                Return m_intSentence
            End Get
        End Property

        Public ReadOnly Property FigNoList As List(Of String)
            Get
                Return m_lstFigNo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Exposed to the dialogs. SearchExample clears and refills it on every search.
    ''' </summary>
    Public ReadOnly Property SentenceFigInfoList As List(Of SentenceFigInfo)
        Get
            Return m_lstSentenceFigInfo
        End Get
    End Property

    Public ReadOnly Property TargetWindow As Microsoft.Office.Interop.Word.Window
        Get
            Return m_oWin
        End Get
    End Property

    ''' <summary>
    ''' Calls SetInit, which adds the control to Word's task panes and makes it visible, so
    ''' constructing the control also displays the pane.
    ''' </summary>
    Public Sub New(rbn As rbnCW, oWin As Microsoft.Office.Interop.Word.Window)
        InitializeComponent()
        SetInit(rbn, oWin)
    End Sub

    ''' <summary>
    ''' Holds the word list of one result sentence so SearchExample can drop sentences whose words
    ''' are all contained in another result.
    ''' </summary>
    Private Class SearchParagraph
        Private m_lststrWords As List(Of String)
        Private m_intID As Integer

        Public Sub New(intID As Integer, strParagraph As String)
            m_intID = intID
            ' Splits the text with GetTextWordList using fixed option flags and keeps only its
            ' WordList.
            m_lststrWords = clsPatStory_DocCommon_CW.GetTextWordList(strParagraph, False, True, Nothing, False, Nothing, Nothing).WordList
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return m_intID
            End Get
        End Property

        Public ReadOnly Property ListWords As List(Of String)
            Get
                Return m_lststrWords
            End Get
        End Property

        ''' <summary>
        ''' Returns True when objRef is a different row and every one of its words also appears in
        ''' this paragraph, meaning this paragraph covers objRef. Example: if this paragraph has
        ''' {A,B,C}, a ref with {A,C} gives True and a ref with {A,D} gives False. Word order and
        ''' repetition are ignored. A ref with no words gives False, so an empty sentence is never
        ''' removed as covered.
        ''' </summary>
        Public Function Similar(objRef As SearchParagraph) As Boolean
            If objRef.ID = m_intID Then Return False
            Dim lst = objRef.ListWords
            If lst.Count = 0 Then Return False
            For n = 0 To lst.Count - 1
                If m_lststrWords.Exists(Function(x) x = lst(n)) = False Then
                    Return False
                End If
            Next

            Return True
        End Function
    End Class

    ''' <summary>
    ''' One grid row together with the three ranking scores, which SetPara computes once in the
    ''' constructor.
    ''' </summary>
    Private Class SearchResult
        Private m_intHeaderID As Integer
        Private m_strItemID As String
        Private m_intParagraph As Integer
        Private m_intSentence As Integer
        Private m_strDocNo As String
        Private m_strSource As String
        Private m_strText As String
        Private m_astrKeyWord() As String
        Private m_intWordCnt As Integer = 0
        Private m_intMinDistance As Integer = 0
        Private m_intHitCnt As Integer = 0

        ''' <summary>
        ''' astrKeyWord is the whitespace-split search text. It may contain repeated or empty words;
        ''' SetPara skips both.
        ''' </summary>
        Public Sub New(intHeaderID As Integer, strItemID As String, intParagraph As Integer, intSencence As Integer, strDocNo As String, strSource As String, strText As String, ParamArray astrKeyWord() As String)
            m_intHeaderID = intHeaderID
            m_strItemID = strItemID
            m_intParagraph = intParagraph
            m_intSentence = intSencence
            m_strDocNo = strDocNo
            m_strSource = strSource
            m_strText = strText
            m_astrKeyWord = astrKeyWord
            SetPara()
        End Sub

        Public ReadOnly Property HeaderID As Integer
            Get
                Return m_intHeaderID
            End Get
        End Property

        Public ReadOnly Property WordCnt As Integer
            Get
                Return m_intWordCnt
            End Get
        End Property

        Public ReadOnly Property MinDistance As Integer
            Get
                Return m_intMinDistance
            End Get
        End Property

        Public ReadOnly Property HitCnt As Integer
            Get
                Return m_intHitCnt
            End Get
        End Property

        Public ReadOnly Property ItemID As String
            Get
                Return m_strItemID
            End Get
        End Property

        Public ReadOnly Property Paragraph As Integer
            Get
                Return m_intParagraph
            End Get
        End Property

        Public ReadOnly Property Sencence As Integer
            Get
                Return m_intSentence
            End Get
        End Property

        Public ReadOnly Property DocNo As String
            Get
                Return m_strDocNo
            End Get
        End Property

        Public ReadOnly Property Source As String
            Get
                Return m_strSource
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return m_strText
            End Get
        End Property

        ''' <summary>
        ''' Computes the scores. WordCnt is the number of distinct keywords found. HitCnt is the
        ''' total number of matches of those keywords. MinDistance is the smallest gap between
        ''' matches of two different found keywords.
        ''' </summary>
        Private Sub SetPara()
            m_intWordCnt = 0
            m_intHitCnt = 0
            Dim lstWords As New List(Of SearchWordInfo)
            For n = 0 To m_astrKeyWord.Length - 1
                Dim k = m_astrKeyWord(n)
                If k = "" Then Continue For
                ' A repeated keyword is scored only once. Only found keywords enter lstWords, so a
                ' repeated keyword that is not found is searched again but adds nothing.
                If lstWords.Exists(Function(x) x.KeyWord = k) = True Then Continue For
                ' The working copy starts from the original text for each keyword, so blanking
                ' done for one keyword never affects the next.
                Dim strText = m_strText
                ' Every keyword longer than k is blanked out with U+3000 before k is searched, so
                ' an occurrence of k inside a longer keyword does not count as a hit of k. The
                ' replacement is requested at the longer keyword's length to keep match positions
                ' aligned with m_strText. Example: with keywords "cell" and "cells" and text
                ' "cells cell", searching "cell" finds one hit at index 6 instead of two. Longest
                ' keywords are replaced first, and the comparison ignores case.
                For Each keyWord In From x In m_astrKeyWord Where x.Length > k.Length Order By x.Length Descending
                    strText = Replace(strText, keyWord, clsUtil_CW.RepeatString(ChrW(&H3000), keyWord.Length), , , CompareMethod.Text)
                Next
                Dim words As New SearchWordInfo(strText, k)
                If words.ExistWord = True Then
                    m_intWordCnt += 1
                    m_intHitCnt += words.HitCount
                    lstWords.Add(words)
                End If
            Next

            ' The value starts at the text length. If fewer than two keywords are found, no pair
            ' exists and the value stays the text length, so among such results the shorter
            ' sentences sort first.
            m_intMinDistance = m_strText.Length
            ' Compares every pair of found keywords: each match of the first keyword against the
            ' matches of the second.
            For n = 0 To lstWords.Count - 2
                Dim w0 As SearchWordInfo
                Dim w1 As SearchWordInfo
                w0 = lstWords(n)
                For i = n + 1 To lstWords.Count - 1
                    w1 = lstWords(i)
                    For Each f0 In w0.WordIndexList
                        For Each f1 In w1.WordIndexList
                            Dim dist = f0.GetDistance(f1)
                            If dist < m_intMinDistance Then
                                m_intMinDistance = dist
                            End If
                            ' Regex.Matches returns matches in increasing index order. Once a
                            ' match of w1 lies after f0, every later match of w1 is farther away,
                            ' so the inner loop stops. Example: in "abc def abc", abc is found at
                            ' 0 and 8 and def at 4; both gaps are 1, so MinDistance is 1, WordCnt
                            ' is 2 and HitCnt is 3.
                            If f1.Index > f0.Index Then Exit For
                        Next
                    Next

                Next
            Next
        End Sub
    End Class

    ''' <summary>
    ''' All regex matches of one keyword in one text, with their count and positions.
    ''' </summary>
    Private Class SearchWordInfo
        Private m_strKeyWord As String
        Private m_lstWordIdx As New List(Of SearchWordIndex)
        Private m_intHitCnt As Integer = 0
        Private m_blnExistWord As Boolean = False

        Public Sub New(strText As String, strKeyWord As String)
            SetInfo(strText, strKeyWord)
        End Sub

        Public ReadOnly Property KeyWord As String
            Get
                Return m_strKeyWord
            End Get
        End Property

        Public ReadOnly Property WordIndexList As List(Of SearchWordIndex)
            Get
                Return m_lstWordIdx
            End Get
        End Property

        Public ReadOnly Property HitCount As Integer
            Get
                Return m_intHitCnt
            End Get
        End Property

        Public ReadOnly Property ExistWord As Boolean
            Get
                Return m_blnExistWord
            End Get
        End Property

        Private Sub SetInfo(strText As String, strKeyWord As String)
            m_strKeyWord = strKeyWord
            If m_lstWordIdx.Exists(Function(x) x.KeyWord = m_strKeyWord) = True Then Exit Sub
            ' The pattern comes from clsUtil_CW.GetWideNarrowPattern applied to the keyword;
            ' prefixing "" guards against a Nothing text. Because the matched text can differ from
            ' the keyword, each SearchWordIndex records the matched value and uses its length.
            Dim matches = Regex.Matches("" & strText, clsUtil_CW.GetWideNarrowPattern(m_strKeyWord, True))
            Dim intCnt = matches.Count
            m_intHitCnt = intCnt
            ' With no matches, ExistWord stays False, HitCount is 0 and the index list stays
            ' empty, so SetPara leaves this keyword out of every score.
            If intCnt <= 0 Then Exit Sub
            m_blnExistWord = True
            For Each m As Match In matches
                m_lstWordIdx.Add(New SearchWordIndex(m.Value, m.Index))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Position and length of one regex match, used by SetPara to measure gaps between matches.
    ''' </summary>
    Private Class SearchWordIndex
        Private m_strKeyWord As String
        Private m_intIdx As Integer
        Private m_intLength As Integer

        Public Sub New(strKeyWord As String, intIdx As Integer)
            m_strKeyWord = strKeyWord
            m_intIdx = intIdx
            m_intLength = m_strKeyWord.Length
        End Sub

        Public ReadOnly Property KeyWord As String
            Get
                Return m_strKeyWord
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return m_intIdx
            End Get
        End Property

        Public ReadOnly Property Length As Integer
            Get
                Return m_intLength
            End Get
        End Property

        ''' <summary>
        ''' Returns the number of characters between the end of the earlier match and the start of
        ''' the later one. Example: a match at 0 with length 3 against a match at 4 gives 4-(0+3)=1.
        ''' Adjacent matches give 0, and overlapping matches give a negative value.
        ''' </summary>
        Public Function GetDistance(infRef As SearchWordIndex) As Integer
            If m_intIdx < infRef.Index Then
                Return infRef.Index - (m_intIdx + m_intLength)
            Else
                Return m_intIdx - (infRef.Index + infRef.Length)
            End If

        End Function
    End Class

    ''' <summary>
    ''' Returns the stored list itself for a header from the last search, and a new empty list for
    ''' any other header.
    ''' </summary>
    Public Function GetTargetDataImageInfoList(intHeaderID As Integer) As List(Of KeyValuePair(Of String, String))
        If m_dicDocFigInfo.ContainsKey(intHeaderID) = True Then
            Return m_dicDocFigInfo(intHeaderID)
        Else
            Return New List(Of KeyValuePair(Of String, String))
        End If
    End Function

    ''' <summary>
    ''' Returns "" for a header that is not among the current results.
    ''' </summary>
    Public Function GetDocSourceName(intHeaderID As Integer) As String
        Dim strSource = ""
        If m_dicDocSourceInfo.ContainsKey(intHeaderID) = True Then
            strSource = m_dicDocSourceInfo(intHeaderID)
        End If
        Return strSource
    End Function

    ''' <summary>
    ''' Finds figure references in strBaseText and maps each reference's text to the figure numbers
    ''' that actually exist in this header's figure list. It returns one pair per distinct reference
    ''' text, with the numbers sorted by SignNumSortKey and de-duplicated. The figure list must
    ''' already be filled by SearchExample.
    ''' </summary>
    Public Function GetImageAnchorInfo(intHeaderID As Integer, strBaseText As String) As List(Of KeyValuePair(Of String, String()))
        Dim lstAnchorInfo As New List(Of KeyValuePair(Of String, String()))
        Dim lstImageNoInDoc = (From x In GetTargetDataImageInfoList(intHeaderID) Select x.Key).ToList
        ' Matches 图 followed by a number made of digits or Chinese numerals, with an optional
        ' suffix of letters, digits, dots, brackets or dashes. Further numbers may follow, each
        ' joined by a separator character or a connector word and optionally preceded by 图 again.
        Dim mcItm = Regex.Matches("" & strBaseText, "图[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*(([,，､、～]|以及|以及|或|到|或|或|或者|或者|或是|或是|或是|从)(图)?[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*)*")
        For Each mi As Match In mcItm
            Dim lstImgNo As New List(Of String)
            Dim strImgName = "" & mi.Value
            ' Strips trailing brackets, dashes, underscores and dots, so "图3(" becomes the
            ' reference "图3".
            strImgName = Regex.Replace("" & strImgName, "[\(（\-‐－―ーｰ_＿\.]+$", "")
            Dim strRest = strImgName
            ' Each START-connector-END pair adds every figure whose position in the document list
            ' lies from START to END, inclusive. Replacing the matched pair with END lets a chain
            ' be handled pair by pair: "1到3到5" becomes "3到5" on the next pass. The loop ends when
            ' no pair is left.
            Do
                Dim mRange As Match = Regex.Match("" & strRest, "(?<START>[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*)(或|到|从|～)(图)?(?<END>[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*)")
                If mRange.Success = True Then
                    Dim strFromToImg = mRange.Value
                    Dim strRtn = ""
                    Dim strStartImgNo As String = mRange.Groups("START").Value
                    Dim strEndImgNo As String = mRange.Groups("END").Value
                    ' A range is expanded only when START exists in the list. Figures are taken by
                    ' list position, so lettered figures between the two ends are included: with
                    ' figures 1, 2, 2A, 3, the reference "1到3" yields 1, 2, 2A and 3.
                    Dim intFrom As Integer = lstImageNoInDoc.FindIndex(Function(x) x = strStartImgNo)
                    If intFrom >= 0 Then
                        Dim to1 As Integer = lstImageNoInDoc.FindIndex(Function(x) x = strEndImgNo)
                        If to1 > 0 Then
                            For n As Integer = intFrom To to1
                                lstImgNo.Add(lstImageNoInDoc(n))
                            Next
                        End If
                    End If
                    strRest = Replace(strRest, strFromToImg, strEndImgNo)
                Else
                    Exit Do
                End If
            Loop

            ' Every number token in the reference is also checked on its own, so single references
            ' and list items such as "图1、4" are collected as well.
            Dim mc = Regex.Matches("" & strImgName, "[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*")
            For Each m1 As Match In mc
                Dim strImgNo = m1.Value
                If lstImageNoInDoc.Contains(strImgNo) = True Then
                    lstImgNo.Add(strImgNo)
                Else
                    ' A token that is not in the list as written is tried again without a trailing
                    ' bracketed part. For example, "2(a)" is matched as "2" when only "2" is
                    ' listed.
                    strImgNo = Regex.Replace("" & strImgNo, "[（\(][^）\)]+[）\)]$", "")
                    If strImgNo <> "" AndAlso lstImageNoInDoc.Contains(strImgNo) = True Then
                        lstImgNo.Add(strImgNo)
                    End If
                End If
            Next

            ' Text repeated in the same sentence is stored once. Worked example: with figures 1 to
            ' 4 and the text "如图1到3所示", the key is "图1到3" and the value is {1,2,3}.
            If lstAnchorInfo.Exists(Function(x) x.Key = strImgName) = False Then
                lstAnchorInfo.Add(New KeyValuePair(Of String, String())(strImgName, lstImgNo.OrderBy(Function(c) New clsPatStory_Common_CW_BL.SignNumSortKey(c)).Distinct.ToArray))
            End If
        Next

        Return lstAnchorInfo
    End Function

    ''' <summary>
    ''' Opens the spec-data dialog, or restores the open one, and points it at the given sentences.
    ''' When created, the dialog takes the pane's height, is shown owned by the Word window and is
    ''' then positioned by SetSubWindowLocation.
    ''' </summary>
    Public Sub ShowSpecData(intHeaderID As Integer, strItemID As String, strFigNo As String, ParamArray atgt() As dlgSpecDataCW.TARGET_SENTENCE)
        If clsUtil_CW.IsFormClosed(m_dlgSpecData) Then
            m_dlgSpecData = New dlgSpecDataCW(Me)
            m_dlgSpecData.Height = Me.Height
            m_dlgSpecData.Show(m_wWin)
            SetSubWindowLocation(m_dlgSpecData)
        Else
            m_dlgSpecData.WindowState = FormWindowState.Normal
        End If
        m_dlgSpecData.Activate()
        ' Called after activation for both new and reused dialogs. It passes the highlight colours
        ' of the current search so the dialog can mark the same keywords.
        m_dlgSpecData.SetForm(intHeaderID, strItemID, m_htc, strFigNo, atgt)
    End Sub

    ''' <summary>
    ''' Single-target overload with no figure number. Grid clicks use it.
    ''' </summary>
    Public Sub ShowSpecData(intHeaderID As Integer, strItemID As String, tgt As dlgSpecDataCW.TARGET_SENTENCE)
        ShowSpecData(intHeaderID, strItemID, "", {tgt})
    End Sub

    ''' <summary>
    ''' Opens the image dialog for the given figures. An empty or Nothing list only produces a
    ''' warning.
    ''' </summary>
    Public Sub ShowImageData(ainf() As dlgSpecImageDataCW.IMAGE_INFO)
        If ainf Is Nothing OrElse ainf.Length = 0 Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "数据不存在")
            Exit Sub
        End If
        ' The image folder is derived from the last search's database path. If the folder is
        ' missing, a warning naming the folder and the database file is shown instead of the
        ' dialog.
        Dim strImgBasePath = clsPatStory_DBCommon_CW.GetSpecImgBasePath(m_strDBPath)

        If System.IO.Directory.Exists(strImgBasePath) = False Then
            clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", "图片文档""{0}""不存在 " & vbCrLf & "对数据库文件进行移动或名称更改时，与DB文件「{1}」放在相同位置请移动""{2}""文件夹或更改名称", strImgBasePath, System.IO.Path.GetFileName(m_strDBPath), System.IO.Path.GetFileName(strImgBasePath))
            Exit Sub
        End If

        If clsUtil_CW.IsFormClosed(m_dlgSpecImageData) Then
            m_dlgSpecImageData = New dlgSpecImageDataCW(Me, ainf)
            m_dlgSpecImageData.Show(m_wWin)
            ' A new image dialog copies the height and top of an open spec-data dialog and sits 40
            ' pixels to the left of it. Otherwise it is sized and placed the same way as the
            ' spec-data dialog.
            If clsUtil_CW.IsFormClosed(m_dlgSpecData) Then
                m_dlgSpecImageData.Height = Me.Height
                SetSubWindowLocation(m_dlgSpecImageData)
            Else
                m_dlgSpecImageData.Height = m_dlgSpecData.Height
                m_dlgSpecImageData.Top = m_dlgSpecData.Top
                m_dlgSpecImageData.Left = m_dlgSpecData.Left - 40
            End If
        Else
            ' A reused dialog receives the new figure list and is restored and activated.
            m_dlgSpecImageData.SetForm(ainf)
            m_dlgSpecImageData.WindowState = FormWindowState.Normal
            m_dlgSpecImageData.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Wraps each figure number of one document in an IMAGE_INFO and forwards the array.
    ''' </summary>
    Public Sub ShowImageData(intHeaderID As Integer, astrImgNo As String())
        ShowImageData(GetImageInfoPara(intHeaderID, astrImgNo))
    End Sub

    Private Sub cmdSearch_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearch.Click
        Try
            SearchExample()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.cmdSearch_Click", ex)
        End Try
    End Sub

    Private Sub cmdImportSpecData_Click(sender As Object, e As EventArgs) Handles cmdImportSpecData.Click
        Try
            clsPatStoryCW_DB.ImportSpecData(m_oWin)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.cmdImportSpecData_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the button and the context-menu item. It collects the figures referenced by
    ''' every grid row and opens them together.
    ''' </summary>
    Private Sub cmdShowAllImage_Click(sender As Object, e As EventArgs) Handles cmdShowAllImage.Click, cmiShowAllImage.Click
        Try
            Dim lstImageInfo As New List(Of dlgSpecImageDataCW.IMAGE_INFO)
            Dim lstKey As New List(Of String)

            For Each r As DataGridViewRow In dgvParagraph.Rows
                Dim intID As Integer = r.Cells(COL_ID.Index).Value
                Dim strFormKey As String = "" & r.Cells(COL_FORM_KEY.Index).Value
                Dim intParagraph As Integer = r.Cells(COL_PARAGRAPH.Index).Value
                Dim intSentence As Integer = r.Cells(COL_SENTENCE.Index).Value
                ' A row is matched to its figure info by all four keys. Rows without a figure
                ' reference have no entry and are skipped.
                Dim info = m_lstSentenceFigInfo.Find(Function(x) x.HeaderID = intID AndAlso x.ItemID = strFormKey AndAlso x.Paragraph = intParagraph AndAlso x.Sentence = intSentence)
                If info Is Nothing = False Then
                    Dim lstFigNo = info.FigNoList
                    For Each strFigNo In lstFigNo
                        ' The key "headerID_figureNo" stops the same figure from being added twice
                        ' when several rows come from one document. Both loops stop once 500
                        ' figures are collected.
                        Dim strKey As String = intID.ToString & "_" & strFigNo
                        If lstKey.Contains(strKey) = False Then
                            lstImageInfo.Add(New dlgSpecImageDataCW.IMAGE_INFO(intID, strFigNo))
                            lstKey.Add(strKey)
                            If lstImageInfo.Count >= 500 Then Exit For
                        End If
                    Next
                End If
                If lstImageInfo.Count >= 500 Then Exit For
            Next
            ' If no row referenced a figure, the list is empty and ShowImageData shows its
            ' warning.
            ShowImageData(lstImageInfo.ToArray)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.cmdShowAllImage_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' On leaving any of the four date boxes, text that clsUtil_CW.IsDateValue accepts is rewritten
    ''' through ConvStrDateToYYYYMMDD. Any other text is left as typed, and CheckTextBoxDate deals
    ''' with it when the search runs.
    ''' </summary>
    Private Sub txtDate_Validating(sender As Object, e As CancelEventArgs) Handles txtTimeStamp_From.Validating, txtTimeStamp_To.Validating, txtAppDate_From.Validating, txtAppDate_To.Validating
        Try
            Dim txt = CType(sender, TextBox)
            Dim strText = Trim(txt.Text)
            If clsUtil_CW.IsDateValue(strText) = True Then
                txt.Text = clsUtil_CW.ConvStrDateToYYYYMMDD(strText)
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr(Me, "ctrSearchSpecData.txtDate_Validating", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Enables the paste-target panel only when the "last" radio is checked. During SetInit this
    ''' handler does nothing, and SetInit applies the same rule in its Finally block.
    ''' </summary>
    Private Sub rdoSelect_Pos_CheckedChanged(sender As Object, e As EventArgs) Handles rdoSelect_Pos_Carret.CheckedChanged, rdoSelect_Pos_Last.CheckedChanged
        Try
            If m_blnInitalized = True Then SetpnlPasteTargetEnabled()
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.rdoSelect_Pos_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the paste target follow the chosen form. If that ID is not in the paste list, which
    ''' has no blank row, the previous selection is restored so the paste combo never ends up with
    ''' nothing selected.
    ''' </summary>
    Private Sub cboForm_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboForm.SelectedValueChanged
        Try
            If m_blnInitalized = True Then
                Dim strFormKey As String = "" & cboForm.SelectedValue
                If strFormKey <> "" Then
                    Dim idx = cboPasteTarget.SelectedIndex
                    cboPasteTarget.SelectedValue = strFormKey
                    If cboPasteTarget.SelectedIndex < 0 Then cboPasteTarget.SelectedIndex = idx
                End If
            End If

        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.cboForm_SelectedValueChanged", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the open spec-data dialog's checkbox in step with this one; the comparison skips the
    ''' assignment when both already agree. The setting is saved to the user parameters on every
    ''' change, including when SetInit restores it.
    ''' </summary>
    Private Sub chkRemoveSign_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveSign.CheckedChanged
        Try
            If clsUtil_CW.IsFormClosed(m_dlgSpecData) = False AndAlso m_dlgSpecData.chkRemoveSign.Checked <> chkRemoveSign.Checked Then
                m_dlgSpecData.chkRemoveSign.Checked = chkRemoveSign.Checked
            End If
            m_htParaUser.Item("PASTE_REMOVE_SIGN") = clsUtil_CW.ConvBlnToStr(chkRemoveSign.Checked)
            clsUtil_CW.SaveAppUserPara(m_htParaUser)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.chkRemoveSign_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the sentence column pastes that sentence into the document. Clicks during a
    ''' search are ignored.
    ''' </summary>
    Private Sub dgvParagraph_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvParagraph.CellDoubleClick
        Try
            If m_blnSearching = True Then Exit Sub
            If dgvParagraph.SelectedCells.Count > 0 AndAlso e.ColumnIndex = COL_ITEM.Index Then
                SetParagraphText()
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.dgvParagraph_CellDoubleClick", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clicking the document-number column opens the spec-data dialog at that row's paragraph and
    ''' sentence. Header clicks (negative row index) and clicks during a search are ignored.
    ''' </summary>
    Private Sub dgvParagraph_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvParagraph.CellContentClick
        Try
            Dim rndx As Integer = e.RowIndex
            If m_blnSearching = True OrElse rndx < 0 Then Exit Sub
            If e.ColumnIndex = COL_DOC_NO.Index Then
                Dim r As DataGridViewRow = dgvParagraph.Rows(rndx)
                Dim intID As Integer = r.Cells(COL_ID.Index).Value
                Dim strFormKey As String = "" & r.Cells(COL_FORM_KEY.Index).Value
                Dim intParagraph As Integer = r.Cells(COL_PARAGRAPH.Index).Value
                Dim intSentence As Integer = r.Cells(COL_SENTENCE.Index).Value
                ShowSpecData(intID, strFormKey, New dlgSpecDataCW.TARGET_SENTENCE(intParagraph, intSentence))
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.dgvParagraph_CellContentClick", ex)
        End Try
    End Sub
    ''' <summary>
    ''' On right-click, rebuilds the context menu for the clicked row from its figure info.
    ''' </summary>
    Private Sub dgvParagraph_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvParagraph.CellMouseDown
        Try
            If e.RowIndex < 0 Then Exit Sub
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim intHeaderID As Integer
                Dim strItemID As String
                Dim intParagraph As Integer
                Dim intSentence As Integer

                ' Selects the clicked cell so the menu visibly applies to that row.
                dgvParagraph(e.ColumnIndex, e.RowIndex).Selected = True
                cmn.Items.Clear()
                intHeaderID = dgvParagraph(COL_ID.Index, e.RowIndex).Value
                strItemID = "" & dgvParagraph(COL_FORM_KEY.Index, e.RowIndex).Value
                intParagraph = dgvParagraph(COL_PARAGRAPH.Index, e.RowIndex).Value
                intSentence = dgvParagraph(COL_SENTENCE.Index, e.RowIndex).Value
                Dim info = m_lstSentenceFigInfo.Find(Function(x) x.HeaderID = intHeaderID AndAlso x.ItemID = strItemID AndAlso x.Paragraph = intParagraph AndAlso x.Sentence = intSentence)
                ' A row with no figure info disables the whole menu.
                If info Is Nothing Then
                    cmn.Enabled = False
                    Exit Sub
                End If
                cmn.Enabled = True
                Dim lstFigNo = info.FigNoList
                ' An entry with an empty number list shows a single disabled placeholder item.
                If lstFigNo.Count = 0 Then
                    Dim mnu As New PatStoryCommon.ExToolStripMenuItem
                    mnu.Text = "（没有附图数据）"
                    mnu.Enabled = False
                    cmn.Items.Add(mnu)
                Else
                    ' Each item stores its figure number in Tag and the header ID in Value;
                    ' cmiImgNo_Click reads both back.
                    For Each strFigNo In lstFigNo
                        Dim cmiImgNo As New PatStoryCommon.ExToolStripMenuItem
                        cmiImgNo.Text = "图" & strFigNo & "显示"
                        cmiImgNo.Tag = strFigNo
                        cmiImgNo.Value = intHeaderID
                        cmn.Items.Add(cmiImgNo)
                        AddHandler cmiImgNo.Click, AddressOf cmiImgNo_Click
                    Next
                    ' With more than one figure, an item holding all numbers joined by tabs,
                    ' followed by a separator, is placed at the top of the menu.
                    If lstFigNo.Count > 1 Then
                        Dim strFigNoAll As String = Join(lstFigNo.ToArray, vbTab)
                        Dim cmiImgNoAll As New PatStoryCommon.ExToolStripMenuItem
                        cmiImgNoAll.Text = "显示以下的全部附图"
                        cmiImgNoAll.Tag = strFigNoAll
                        cmiImgNoAll.Value = intHeaderID
                        cmn.Items.Insert(0, cmiImgNoAll)
                        AddHandler cmiImgNoAll.Click, AddressOf cmiImgNo_Click
                        cmn.Items.Insert(1, New ToolStripSeparator)
                    End If
                    ' The shared show-all items are appended after the per-row items. The
                    ' Items.Clear at the start of the handler removes them again before the next
                    ' rebuild.
                    cmn.Items.Add(cmisepShowAllImage)
                    cmn.Items.Add(cmiShowAllImage)
                End If
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.dgvParagraph_CellMouseDown", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Draws the document-number column itself: the default painter draws everything except the
    ''' foreground, then the text is drawn centred and shortened with an ellipsis.
    ''' </summary>
    Private Sub dgvParagraph_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvParagraph.CellPainting
        Try
            Dim rndx As Integer = e.RowIndex
            If rndx < 0 Then Exit Sub
            Dim cndx As Integer = e.ColumnIndex
            If cndx <> COL_DOC_NO.Index Then Exit Sub

            Dim strText As String = e.Value

            'テキストを表示するための矩形を求める
            Dim cellRect = e.CellBounds
            ' Insets the text area by 3 pixels on each side.
            Dim textRect As New Rectangle(cellRect.X + 3, cellRect.Y + 3, cellRect.Width - 6, cellRect.Height - 6)
            'セルのスタイルからフォントを決定する
            Dim cellFont As System.Drawing.Font = e.CellStyle.Font

            '描画部分だけを得る
            Dim parts As DataGridViewPaintParts = e.PaintParts

            ' Custom drawing is done only when the foreground is requested; any other paint
            ' request falls through to default painting.
            If (parts And DataGridViewPaintParts.ContentForeground) = DataGridViewPaintParts.ContentForeground Then
                'コンテンツ前景部分以外を描画する
                Dim paint As DataGridViewPaintParts = parts And (Not DataGridViewPaintParts.ContentForeground)
                e.Paint(e.ClipBounds, paint)

                'テキストを描画する
                Dim g As Graphics = e.Graphics
                System.Windows.Forms.TextRenderer.DrawText(g, strText, cellFont, textRect, Color.Black, TextFormatFlags.EndEllipsis Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)

                ' Marks the cell as handled so the default painter does not draw its own text over
                ' the custom text.
                e.Handled = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.dgvParagraph_CellPainting", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the menu from opening while the grid has no rows.
    ''' </summary>
    Private Sub cmn_Opening(sender As Object, e As CancelEventArgs) Handles cmn.Opening
        Try
            If dgvParagraph.Rows.Count = 0 Then
                e.Cancel = True
            End If
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.cmn_Opening", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Tag holds either one figure number or a tab-joined list, so splitting on tab covers both
    ''' kinds of item.
    ''' </summary>
    Private Sub cmiImgNo_Click(sender As Object, e As EventArgs)
        Try
            Dim mnu As PatStoryCommon.ExToolStripMenuItem = sender
            Dim intHeaderID As Integer = mnu.Value
            Dim strImgNo As String = mnu.Tag
            ShowImageData(intHeaderID, Split(strImgNo, vbTab))
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.cmiImgNo_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Docks the control as a right-hand task pane of the Word window and prepares every combo and
    ''' option. The m_blnInitalized flag keeps the change handlers idle until the Finally block.
    ''' </summary>
    Private Sub SetInit(rbn As rbnCW, oWin As Microsoft.Office.Interop.Word.Window)
        m_blnInitalized = False
        Try
            m_rbn = rbn
            m_oWin = oWin
            ' The control stays hidden while it is added to the task panes and is shown once the
            ' pane is visible.
            Me.Visible = False
            m_cp = Globals.ThisAddIn_CW.CustomTaskPanes.Add(Me, "例文检索", m_oWin)
            m_cp.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
            m_cp.Visible = True
            Me.Visible = True
            ' Width is set after the pane is shown, and docking is restricted to the left and
            ' right sides.
            m_cp.Width = 530
            m_cp.DockPositionRestrict = Microsoft.Office.Core.MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoHorizontal
            Dim oDoc As Microsoft.Office.Interop.Word.Document = m_oWin.Document
            Dim vstoDoc As Microsoft.Office.Tools.Word.Document
            vstoDoc = Globals.Factory.GetVstoObject(oDoc)
            ' Closing the document removes the pane. CloseCtrl detaches this handler when the pane
            ' is closed by the user.
            AddHandler vstoDoc.Shutdown, AddressOf doc_Shutdown
            m_doc = vstoDoc

            tip.SetToolTip(cmdSearch, TIP_SEARCH_SPEC)
            tip.SetToolTip(cmdImportSpecData, TIP_IMPORT_SPEC_DATA)
            clsPatStory_Common_CW_BL.SetGridElementSizeByDpi(dgvParagraph)
            m_strWhere = ""

            ' The form rows with GET_EXAMPLE set to true become a comma-separated list of IDs
            ' quoted by ConvSQLChar. When there are no such rows, the fixed condition "ID = 'zzz'"
            ' is sent instead.
            Dim drForm() = m_dtFormInfo.Select("GET_EXAMPLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False))
            If drForm.Length = 0 Then
                m_strWhere = "ID = 'zzz'"
            Else
                For n = 0 To drForm.Length - 1
                    If m_strWhere <> "" Then m_strWhere &= ","
                    m_strWhere &= clsUtil_CW.ConvSQLChar(drForm(n).Item("ID") & "")
                Next
            End If

            ' The form combo works on a copy of the form table with an extra first row whose ID is
            ' empty. That row passes the GET_EXAMPLE filter, and its empty ID is sent as
            ' TARGET_ITEM_ID.
            Dim dtForm = m_dtFormInfo.Copy
            Dim dr = dtForm.NewRow
            dr.Item("SHORT_NAME") = "（无指定）"
            dr.Item("GET_EXAMPLE") = clsUtil_CW.ConvBlnToStr(True)
            dr.Item("ID") = ""
            dtForm.Rows.InsertAt(dr, 0)
            dtForm.AcceptChanges()
            Dim dvFrom As New DataView(dtForm)
            dvFrom.RowFilter = "GET_EXAMPLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
            Me.cboForm.DataSource = dvFrom
            Me.cboForm.DisplayMember = "SHORT_NAME"
            Me.cboForm.ValueMember = "ID"

            ' The paste-target combo uses a plain filtered copy with no blank row, so it always
            ' names a real form.
            Dim dtPaste = m_dtFormInfo.Copy()
            Dim dvPaste As New DataView(dtPaste)
            dvPaste.RowFilter = "GET_EXAMPLE " & clsUtil_CW.ConvSQLChar_WhereEqual(clsUtil_CW.ConvBlnToStr(True), False)
            Me.cboPasteTarget.DataSource = dvPaste
            Me.cboPasteTarget.DisplayMember = "SHORT_NAME"
            Me.cboPasteTarget.ValueMember = "ID"

            SetCboAndOr(cboAndOr_KeyWord)
            SetCboAndOr(cboAndOr_PatentName)
            SetCboAndOr(cboAndOr_Applicant)
            SetCboAndOr(cboAndOr_Inventor)
            SetCboAndOr(cboAndOr_SeiriNo)
            SetCboAndOr(cboAndOr_IPC)

            SetCboHistory()

            ' The remove-sign option is restored only when a value was saved earlier.
            Dim strRemoveSign As String = "" & m_htParaUser.Item("PASTE_REMOVE_SIGN")
            If strRemoveSign <> "" Then
                Me.chkRemoveSign.Checked = clsUtil_CW.ConvStrToBln(strRemoveSign)
            End If
            Me.lblCnt.Text = ""
            ' Loads the template document into the hidden browser that PasteHtml works through.
            Me.wbWork.DocumentText = My.Resources.edtmp
            m_wWin = New clsPatStoryCW_BL.WordWindow(WordHanleUtility.GetHandleByWordWindow(m_oWin))

            ' Preselects the form at the Word caret. If that form is not listed, each combo falls
            ' back to its first row, which for the form combo is the blank row.
            Dim strID = clsPatStoryCW_BL.GetItemIDByCarret(m_oWin)
            Me.cboForm.SelectedValue = strID
            If cboForm.SelectedIndex < 0 Then cboForm.SelectedIndex = 0
            Me.cboPasteTarget.SelectedValue = strID
            If cboPasteTarget.SelectedIndex < 0 Then cboPasteTarget.SelectedIndex = 0

        Finally
            ' Runs even when setup throws, so the handlers become active and the panel state
            ' matches the radio buttons.
            m_blnInitalized = True
            SetpnlPasteTargetEnabled()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the fixed operators AND, OR and NOT, with AND as the default.
    ''' </summary>
    Private Sub SetCboAndOr(cbo As ComboBox)
        cbo.Items.Add("AND")
        cbo.Items.Add("OR")
        cbo.Items.Add("NOT")
        cbo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Records the current text of each search combo in its history and refreshes the drop-down
    ''' lists.
    ''' </summary>
    Private Sub AddHistory()
        AddHistory(m_objHist_App, cboSearchKey)
        AddHistory(m_objHist_Name, cboPatentName)
        AddHistory(m_objHist_Applicant, cboApplicant)
        AddHistory(m_objHist_Inventor, cboInventor)
        AddHistory(m_objHist_SeiriNo, cboSeiriNo)
        AddHistory(m_objHist_IPC, cboIPC)
    End Sub

    Private Sub AddHistory(objHist As clsPatStory_Common_CW_BL.SearchKeyWordHistory, cbo As ComboBox)
        objHist.AddHistory(cbo.Text)
        SetCboHistory(objHist, cbo)
    End Sub

    Private Sub SetCboHistory()
        SetCboHistory(m_objHist_App, cboSearchKey)
        SetCboHistory(m_objHist_Name, cboPatentName)
        SetCboHistory(m_objHist_Applicant, cboApplicant)
        SetCboHistory(m_objHist_Inventor, cboInventor)
        SetCboHistory(m_objHist_SeiriNo, cboSeiriNo)
        SetCboHistory(m_objHist_IPC, cboIPC)
    End Sub

    ''' <summary>
    ''' Refills the drop-down list from the history. Only the keyword combo takes the first history
    ''' entry, and only when it is empty.
    ''' </summary>
    Private Sub SetCboHistory(objHist As clsPatStory_Common_CW_BL.SearchKeyWordHistory, cbo As ComboBox)
        cbo.Items.Clear()
        Dim strHist = objHist.KeyWords
        For Each k In strHist
            cbo.Items.Add(k)
        Next
        If cbo.Equals(cboSearchKey) AndAlso cbo.Text = "" AndAlso strHist.Length > 0 Then
            cbo.Text = strHist(0)
        End If
    End Sub

    Private Sub SetpnlPasteTargetEnabled()
        pnlPasteTarget.Enabled = rdoSelect_Pos_Last.Checked
    End Sub

    ''' <summary>
    ''' Checks one date box. Empty text is accepted. Text recognised as a date is rewritten in
    ''' yyyyMMdd. Other text goes to ConvYYYYMMDDToStrDate, and an empty result shows a warning,
    ''' focuses the box and returns False. The box text is always replaced with the final value.
    ''' </summary>
    Private Function CheckTextBoxDate(txtDate As TextBox, strTextBoxName As String) As Boolean
        Dim strDate = Trim(txtDate.Text)
        If strDate <> "" Then
            If clsUtil_CW.IsDateValue(strDate) = True Then
                strDate = CDate(strDate).ToString(DATE_FMT)
            Else
                strDate = clsUtil_CW.ConvYYYYMMDDToStrDate(strDate, DATE_FMT)
                If strDate = "" Then
                    clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "确认", """{0}""被识别为一个日期。", strTextBoxName)
                    txtDate.Focus()
                    Return False
                End If
            End If
        End If
        txtDate.Text = strDate
        Return True
    End Function
    ''' <summary>
    ''' Runs one search: it checks the inputs, sends the criteria to the database, optionally drops
    ''' covered sentences, builds the figure and source caches, scores every sentence and fills the
    ''' grid in rank order.
    ''' </summary>
    Private Sub SearchExample()
        Dim dbrslt As AddInDB_BL_CW.DBResult
        Dim dtSpecData As DataTable
        Dim dtSpecImage As DataTable
        Dim cnt As Integer

        Try
            Dim addInCW = Globals.ThisAddIn_CW
            ' The keyword is required, and each date check can stop the search. These exits are
            ' inside the Try, so the Finally still runs and AddHistory records the texts even for
            ' a search that was stopped.
            If clsCheckCtrl_CW.ChkComboBoxNotNull(Me.cboSearchKey, clsCheckCtrl_CW.COMBOBOX_CHECK_DATA.TEXT, Me.lblSearchKey.Text) = False Then Exit Sub
            If CheckTextBoxDate(txtAppDate_From, lblAppDate.Text & "(From)") = False Then Exit Sub
            If CheckTextBoxDate(txtAppDate_To, lblAppDate.Text & "(To)") = False Then Exit Sub
            If CheckTextBoxDate(txtTimeStamp_From, lblTimeStamp.Text & "(From)") = False Then Exit Sub
            If CheckTextBoxDate(txtTimeStamp_To, lblTimeStamp.Text & "(To)") = False Then Exit Sub
            Me.m_blnSearching = True
            ' Hides the grid behind a centred label. Update repaints the control before the
            ' blocking database call.
            lblSearch.Location = New Point(dgvParagraph.Location.X + CInt((dgvParagraph.Width - lblSearch.Width) / 2), dgvParagraph.Location.Y + CInt((dgvParagraph.Height - lblSearch.Height) / 2))
            Me.dgvParagraph.Visible = False
            lblSearch.Visible = True
            Me.Update()

            Me.dgvParagraph.Rows.Clear()
            m_htc = New clsPatStory_Common_CW_BL.HilightTextColor(Color.Cyan)

            ' Clears the caches so figures and sources from the previous search are not mixed with
            ' the new results.
            m_dicDocFigInfo.Clear()
            m_dicDocSourceInfo.Clear()
            m_lstSentenceFigInfo.Clear()
            Me.lblCnt.Text = ""

            ' Criteria rows are added only for non-empty fields, each with its AND/OR/NOT choice.
            ' Dates, the chosen form and m_strWhere are sent as single parameters.
            Dim ps As New AddInDB_BL_CW.ParaInfo
            Dim dtParaSearch As New DataTable
            dtParaSearch.Columns.Add("PARA_ITEM", GetType(String))
            dtParaSearch.Columns.Add("PARA_TEXT", GetType(String))
            dtParaSearch.Columns.Add("AND_OR_TYPE", GetType(String))
            AddSearchTablePara(dtParaSearch, "SEARCH_KEYWORDS", Trim("" & cboSearchKey.Text), cboAndOr_KeyWord.Text)
            AddSearchTablePara(dtParaSearch, "SEARCH_PATENT_NAME", Trim("" & cboPatentName.Text), cboAndOr_PatentName.Text)
            AddSearchTablePara(dtParaSearch, "SEARCH_SEIRI_NO", Trim("" & cboSeiriNo.Text), cboAndOr_SeiriNo.Text)
            AddSearchTablePara(dtParaSearch, "SEARCH_IPC", Trim("" & cboIPC.Text), cboAndOr_IPC.Text)
            AddSearchTablePara(dtParaSearch, "SEARCH_APPLICANT", Trim("" & cboApplicant.Text), cboAndOr_Applicant.Text)
            AddSearchTablePara(dtParaSearch, "SEARCH_INVENTOR", Trim("" & cboInventor.Text), cboAndOr_Inventor.Text)
            ps.AddTable(dtParaSearch, "SEARCH_PARA")
            ps.AddPara("SEARCH_APP_DATE_FROM", Me.txtAppDate_From.Text)
            ps.AddPara("SEARCH_APP_DATE_TO", Me.txtAppDate_To.Text)
            ps.AddPara("SEARCH_FILE_TIME_STAMP_FROM", Me.txtTimeStamp_From.Text)
            ps.AddPara("SEARCH_FILE_TIME_STAMP_TO", Me.txtTimeStamp_To.Text)
            ps.AddPara("TARGET_ITEM_ID", "" & Me.cboForm.SelectedValue)
            ps.AddPara("ALL_ITEM_SQL", m_strWhere)
            ps.Type = AddInDB_BL_CW.REQ_TYPE.GetSpecData
            dbrslt = clsPatStoryCW_DB.GetDBResult(ps, Me.m_oWin)
            ' A Nothing result ends the search silently; an unavailable result shows its message
            ' as a warning.
            If dbrslt Is Nothing Then Exit Sub
            If dbrslt.Available = False Then
                clsPatStory_Msg_CW.ShowMsg(clsPatStory_Msg_CW.MSG_TYPE.WAR, "数量超过上限", dbrslt.Message)
                Exit Sub
            End If
            m_strDBPath = dbrslt.DBPath
            dtSpecData = dbrslt.GetTable("SPEC_DATA")
            Me.dgvParagraph.Rows.Clear()
            cnt = dtSpecData.Rows.Count

            ' Sentences are walked from the end, so RemoveAt never shifts entries not yet visited
            ' and arydr(n) stays aligned with lstSentence(n). Example: if A has {x,y,z} and B has
            ' {x,z}, B is deleted because A covers it. If two sentences have the same words, the
            ' later one is deleted first, and the earlier one is then kept because nothing covers
            ' it any more.
            If Me.chkRemoveSimilar.Checked Then

                Dim arydr As DataRow() = dtSpecData.Select()
                Dim lstSentence = New List(Of SearchParagraph)
                For n = 0 To arydr.Length - 1
                    lstSentence.Add(New SearchParagraph(arydr(n)("ID"), "" & arydr(n)("EX_SENTENCE")))
                Next

                For n = lstSentence.Count - 1 To 0 Step -1
                    Dim ks = lstSentence(n)
                    If lstSentence.Exists(Function(x) x.Similar(ks)) = True Then
                        arydr(n).Delete()
                        lstSentence.RemoveAt(n)
                    End If
                Next
                ' Commits the deletions so that Rows.Count and Rows(n) below see only the
                ' remaining rows.
                dtSpecData.AcceptChanges()
            End If

            cnt = dtSpecData.Rows.Count
            Me.lblCnt.Text = clsUtil_CW.GetStringFormat(LABEL_COUNT, cnt)

            ' Collapses runs of whitespace so the split yields one entry per word. Each non-empty
            ' word is then registered with m_htc in input order.
            Dim strWordNarrow = System.Text.RegularExpressions.Regex.Replace("" & Trim("" & Me.cboSearchKey.Text), "\s+", " ")

            Dim aryKey = Split(strWordNarrow, " ")
            For Each k In aryKey
                Dim word = Trim(k)
                If word = "" Then Continue For
                m_htc.GetTextColor(word)
            Next
            ' Figures are added sorted by header and then by SignNumSortKey of IMG_NO, which gives
            ' each document's list the order that range expansion needs. This must run before the
            ' sentence loop below.
            dtSpecImage = dbrslt.GetTable("SPEC_IMAGE")
            For Each r In From x As DataRow In dtSpecImage.Rows Order By x("HEADER_ID"), New clsPatStory_Common_CW_BL.SignNumSortKey("" & x("IMG_NO"))
                Dim strImageNameInDoc = "" & r("IMG_FILE_NAME")
                Dim intHeaderID As Integer = r("HEADER_ID")
                Dim strImgPath = clsPatStory_DBCommon_CW.GetSpecImgPath(clsPatStory_DBCommon_CW.GetSpecImgBasePath(m_strDBPath), intHeaderID, strImageNameInDoc, False)

                Dim lstImgInfo As List(Of KeyValuePair(Of String, String))
                If m_dicDocFigInfo.ContainsKey(intHeaderID) = True Then
                    lstImgInfo = m_dicDocFigInfo(intHeaderID)
                Else
                    lstImgInfo = New List(Of KeyValuePair(Of String, String))
                    m_dicDocFigInfo.Add(intHeaderID, lstImgInfo)
                End If
                lstImgInfo.Add(New KeyValuePair(Of String, String)("" & r("IMG_NO"), strImgPath))
            Next

            Dim lstSearchResult As New List(Of SearchResult)
            Dim intPrevID As Integer = -1

            For n = 0 To dtSpecData.Rows.Count - 1
                Dim dr = dtSpecData.Rows(n)
                Dim intID As Integer = dr("HEADER_ID")
                Dim strItemID As String = "" & dr("ITEM_ID")
                Dim intParagraph As Integer = dr("PARAGRAPH_NO")
                Dim intSentence As Integer = dr("SENTENCE_NO")
                Dim strSrcFile = "" & dr("SRC_FILE")
                Dim strDocNo = "" & dr("DOC_NO")
                Dim strText = "" & dr("EX_SENTENCE")

                ' Unions the figure numbers of every reference in the sentence and records them
                ' for the grid menus and the show-all command.
                Dim lst = GetImageAnchorInfo(intID, strText)
                Dim lstImageNoInText As New List(Of String)
                If lst.Count > 0 Then
                    For Each x In lst
                        lstImageNoInText.AddRange(x.Value)
                    Next
                    lstImageNoInText = (From x In lstImageNoInText Order By New clsPatStory_Common_CW_BL.SignNumSortKey(x) Distinct).ToList
                    m_lstSentenceFigInfo.Add(New SentenceFigInfo(intID, strItemID, intParagraph, intSentence, lstImageNoInText))
                End If

                ' Every remaining row becomes a scored result, whether or not it references
                ' figures.
                lstSearchResult.Add(New SearchResult(intID, strItemID, intParagraph, intSentence, strDocNo, strSrcFile, strText, aryKey))

                If m_dicDocSourceInfo.ContainsKey(intID) = False Then
                    m_dicDocSourceInfo.Add(intID, strSrcFile)
                End If
            Next

            ' Ranking: more distinct keywords first, then the smaller gap between keywords, then
            ' more total hits.
            lstSearchResult = (From x As SearchResult In lstSearchResult Order By x.WordCnt Descending, x.MinDistance, x.HitCnt Descending).ToList


            For Each sr In lstSearchResult

                ' The value order here must follow the grid's column order: ID, item, paragraph,
                ' sentence, document number, sentence text.
                Me.dgvParagraph.Rows.Add(sr.HeaderID, sr.ItemID, sr.Paragraph, sr.Sencence, sr.Source, sr.Text)
                Dim dgvr = Me.dgvParagraph.Rows(Me.dgvParagraph.Rows.Count - 1)
                Dim c = dgvr.Cells(Me.COL_DOC_NO.Index)
                Dim strToolTipText As String = "文件名：" & sr.Source & vbCrLf & "点击显示此文献检索位置的前后内容"
                c.ToolTipText = strToolTipText
                dgvr.Cells(COL_ITEM.Index).ToolTipText = TIP_PASTE_EXAMPLE
            Next
            ' Clears the cell the grid selects by itself, so no row looks chosen after a search.
            If Me.dgvParagraph.SelectedCells.Count > 0 Then
                Me.dgvParagraph.SelectedCells(0).Selected = False
            End If

        Finally
            ' Restores the grid and the flag and records history on every exit, including
            ' validation exits and errors.
            Me.lblSearch.Visible = False
            Me.dgvParagraph.Visible = True
            Me.m_blnSearching = False
            AddHistory()

        End Try
    End Sub
    ''' <summary>
    ''' Adds one criteria row only when its text is non-empty, so blank fields never reach the
    ''' query.
    ''' </summary>
    Private Sub AddSearchTablePara(dtPara As DataTable, strKey As String, strText As String, strAndOr As String)

        If strText <> "" Then
            Dim para = dtPara.NewRow
            para("PARA_ITEM") = strKey
            para("PARA_TEXT") = strText
            para("AND_OR_TYPE") = strAndOr
            dtPara.Rows.Add(para)
        End If
    End Sub
    ''' <summary>
    ''' Places the dialog so that its right edge meets the right edge of the control's bounds mapped
    ''' to the screen, with the tops aligned.
    ''' </summary>
    Private Sub SetSubWindowLocation(frmSub As Form)
        Dim rctSearch As Rectangle = Me.RectangleToScreen(Me.Bounds)
        frmSub.Location = New Point(rctSearch.Right - frmSub.Width, rctSearch.Top)
    End Sub

    ''' <summary>
    ''' Task pane that hosts this control; doc_Shutdown and CloseCtrl remove it from the add-in's
    ''' panes.
    ''' </summary>
    Public m_cp As Microsoft.Office.Tools.CustomTaskPane = Nothing
    ''' <summary>
    ''' Pastes the selected grid sentence into the document. It does nothing unless the selected
    ''' cell is in the sentence column and holds text after TrimMultiLine.
    ''' </summary>
    Private Sub SetParagraphText()
        Dim cell As DataGridViewCell = dgvParagraph.SelectedCells(0)
        If cell.ColumnIndex <> COL_ITEM.Index Then Exit Sub
        Dim strText = "" & cell.Value
        strText = clsUtil_CW.TrimMultiLine(strText)
        If strText = "" Then Exit Sub

        Dim blnPasteTarget = rdoSelect_Pos_Last.Checked
        Dim strTargetID = "" & cboPasteTarget.SelectedValue
        If rdoSelect_Pos_Last.Checked = True Then
            ' When pasting at the end of the chosen item, the text is prefixed with an ideographic
            ' space (U+3000).
            strText = ChrW(&H3000) & strText
        End If
        ' The shared font fields are cleared first so a font from an earlier paste is not reused.
        ' The size starts at 10, and the name and size are stored only when GetFontInfo returns a
        ' name for the target item.
        clsPatStoryCW_BL.m_strFontName = ""
        Dim sglFontSize As Single = 10
        Dim strFontName As String = clsPatStoryCW_BL.GetFontInfo(m_oWin, strTargetID, sglFontSize)
        If strFontName <> "" Then
            clsPatStoryCW_BL.m_strFontName = strFontName
            clsPatStoryCW_BL.m_sglFonSize = sglFontSize
        End If
        PasteHtml(strText, blnPasteTarget, strTargetID, chkRemoveSign.Checked)
    End Sub

    ''' <summary>
    ''' Gives the Word window focus, then pastes through the hidden browser loaded in SetInit.
    ''' </summary>
    Public Sub PasteHtml(strHtml As String, blnAddTargetItem As Boolean, Optional strTargetID As String = "", Optional blnRemoveSign As Boolean = False)
        m_oWin.SetFocus()
        clsPatStoryCW_BL.PasteHtml(m_oWin, wbWork, strHtml, blnAddTargetItem, m_rbn, strTargetID, blnRemoveSign)
    End Sub
    Private Function GetImageInfoPara(intHeaderID As Integer, astrImageNo As String()) As dlgSpecImageDataCW.IMAGE_INFO()
        Return (From n In astrImageNo Select New dlgSpecImageDataCW.IMAGE_INFO(intHeaderID, n)).ToArray
    End Function

    ''' <summary>
    ''' Removes the pane when its document closes. Errors are shown, not thrown.
    ''' </summary>
    Private Sub doc_Shutdown(sender As Object, e As EventArgs)
        Try
            Globals.ThisAddIn_CW.CustomTaskPanes.Remove(m_cp)
        Catch ex As Exception
            clsPatStory_Msg_CW.ShowErr("ctrSearchSpecData.doc_Shutdown", ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        CloseCtrl()
    End Sub
    ''' <summary>
    ''' Detaches the shutdown handler before removing the pane, so closing the document later does
    ''' not try to remove it a second time.
    ''' </summary>
    Private Sub CloseCtrl()
        If m_doc IsNot Nothing Then
            RemoveHandler m_doc.Shutdown, AddressOf doc_Shutdown
            m_doc = Nothing
        End If
        Globals.ThisAddIn_CW.CustomTaskPanes.Remove(m_cp)
    End Sub

End Class

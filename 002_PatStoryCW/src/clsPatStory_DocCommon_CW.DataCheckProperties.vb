' DataCheck collects the warnings produced by a document check and describes which documents and
' files that check covered. The constructor clears the file names and comment and stores the
' patent flag. Callers then set the Check* flags and CheckFileName_* paths and call AddWarn once
' per finding. WarnList, CheckFileName, CheckDocs and the two Exist* properties are recomputed
' from that shared state on every read, so their order relative to AddWarn only affects what they
' report. AddWarn skips duplicate text warnings and narrows the exception highlight words before
' appending.
Option Explicit On
Option Strict On

Imports System.IO

Partial Public Class clsPatStory_DocCommon_CW
    Partial Public Class DataCheck
        ' @see AddWarnを呼びすぎない。
        ' @note あらかじめm_lstWarnをチェックしてから呼ぶと高速化される
        Private m_lstWarn As New List(Of clsPatStory_DocCommon_CW.DataCheckWarn)

        ''' <summary>
        ''' The Check* flags are set by their field initializers before this body runs, so a new
        ''' instance reports all five documents as checked until a caller clears some of them.
        ''' </summary>
        Public Sub New(Optional blnIsTokkyo As Boolean = True)
            m_blnIsTokkyo = True
            ' File names start as empty strings, and CheckFileName filters out empty strings, so a
            ' document whose name is never set simply does not appear there.
            m_strCheckFileName_Application = ""
            m_strCheckFileName_Specification = ""
            m_strCheckFileName_Claim = ""
            m_strCheckFileName_Summary = ""
            m_strCheckFileName_Figure = ""

            m_strComment = ""
            m_blnIsTokkyo = blnIsTokkyo
        End Sub

        ''' <summary>
        ''' Returns the live list itself rather than a snapshot, so callers see warnings added later
        ''' and can change the list that the Exist* properties scan.
        ''' </summary>
        Public ReadOnly Property WarnList() As List(Of clsPatStory_DocCommon_CW.DataCheckWarn)
            Get
                Return m_lstWarn
            End Get
        End Property

        Public ReadOnly Property IsTokkyo As Boolean
            Get
                Return m_blnIsTokkyo
            End Get
        End Property

        ''' <summary>
        ''' Each flag only affects the label text built by CheckDocs in this class.
        ''' </summary>
        Private m_blnCheckApplication As Boolean = True
        Public Property CheckApplication As Boolean
            Get
                Return m_blnCheckApplication
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckApplication = value
            End Set
        End Property
        Private m_blnCheckSpecification As Boolean = True
        Public Property CheckSpecification As Boolean
            Get
                Return m_blnCheckSpecification
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckSpecification = value
            End Set
        End Property
        Private m_blnCheckClaim As Boolean = True
        Public Property CheckClaim As Boolean
            Get
                Return m_blnCheckClaim
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckClaim = value
            End Set
        End Property
        Private m_blnCheckSummary As Boolean = True
        Public Property CheckSummary As Boolean
            Get
                Return m_blnCheckSummary
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckSummary = value
            End Set
        End Property
        Private m_blnCheckFigure As Boolean = True
        Public Property CheckFigure As Boolean
            Get
                Return m_blnCheckFigure
            End Get
            Set(ByVal value As Boolean)
                m_blnCheckFigure = value
            End Set
        End Property

        Private m_blnIsTokkyo As Boolean
        Private m_strCheckFileName_Application As String
        Private m_strCheckFileName_Specification As String
        Private m_strCheckFileName_Claim As String
        Private m_strCheckFileName_Summary As String
        Private m_strCheckFileName_Figure As String

        Public Property CheckFileName_Application As String
            Get
                Return m_strCheckFileName_Application
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Application = value
            End Set
        End Property

        Public Property CheckFileName_Specification As String
            Get
                Return m_strCheckFileName_Specification
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Specification = value
            End Set
        End Property

        Public Property CheckFileName_Claim As String
            Get
                Return m_strCheckFileName_Claim
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Claim = value
            End Set
        End Property

        Public Property CheckFileName_Summary As String
            Get
                Return m_strCheckFileName_Summary
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Summary = value
            End Set
        End Property

        Public Property CheckFileName_Figure As String
            Get
                Return m_strCheckFileName_Figure
            End Get
            Set(ByVal value As String)
                m_strCheckFileName_Figure = value
            End Set
        End Property

        ''' <summary>
        ''' チェックに使用した書類ファイル名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CheckFileName As String
            Get
                ' The order of these adds decides which file name is shown: specification first,
                ' then claim, summary, application and figure.
                Dim lstStr As New List(Of String)
                lstStr.Add(m_strCheckFileName_Specification)
                lstStr.Add(m_strCheckFileName_Claim)
                lstStr.Add(m_strCheckFileName_Summary)
                lstStr.Add(m_strCheckFileName_Application)
                lstStr.Add(m_strCheckFileName_Figure)

                ' Empty names are dropped and identical paths collapse to one, so the same file
                ' set for two documents still counts as a single file.
                lstStr = lstStr.Where(Function(z) z <> "").Distinct().ToList()

                If lstStr.Count = 0 Then
                    Return ""
                End If

                ' Only the file part of the first remaining path is kept. For example,
                ' specification "docs\spec.txt" plus a different claim file gives "spec.txt・他",
                ' while a single distinct path gives just "spec.txt".
                Dim str As String = Path.GetFileName(lstStr(0))

                If lstStr.Count > 1 Then
                    str = str & "・他"
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' Builds a "・"-separated label of the enabled documents in a fixed order. For example,
        ''' with only Application and Claim enabled the text grows to "・申请书・权利要求书" and is returned
        ''' as "申请书・权利要求书"; with no flag set it is "".
        ''' </summary>
        Public ReadOnly Property CheckDocs As String
            Get
                Dim str As String = ""

                If m_blnCheckApplication = True Then
                    str = str & "・申请书"
                End If
                If m_blnCheckSpecification = True Then
                    str = str & "・说明书"
                End If
                If m_blnCheckClaim = True Then
                    str = str & "・权利要求书"
                End If
                If m_blnCheckSummary = True Then
                    str = str & "・摘要"
                End If
                If m_blnCheckFigure = True Then
                    str = str & "・附图"
                End If
                If str <> "" Then
                    ' Mid is 1-based, so starting at 2 drops just the leading separator.
                    str = Mid(str, 2)
                End If
                Return str
            End Get
        End Property

        Private m_strComment As String
        Public Property Comment As String
            Get
                Return m_strComment
            End Get
            Set(ByVal value As String)
                m_strComment = value
            End Set
        End Property

        ''' <summary>
        ''' Scans only the warnings whose IsTokkyo_PCT equals this instance's IsTokkyo. A True flag
        ''' marks the first kind and a False flag marks the second kind. The loop stops as soon as
        ''' both kinds are marked. With no matching warnings, the result stays None.
        ''' </summary>
        Public ReadOnly Property ExistTokkyoJitsuyoWord() As EXIST_TOKKYO_JITSUYO_WORD
            Get
                Dim blnTokkyo As Boolean = False
                Dim blnJitsuyo As Boolean = False

                Dim result_ As EXIST_TOKKYO_JITSUYO_WORD = EXIST_TOKKYO_JITSUYO_WORD.None
                Dim warn As clsPatStory_DocCommon_CW.DataCheckWarn

                For Each warn In m_lstWarn.Where(Function(x) x.IsTokkyo_PCT = IsTokkyo)
                    If warn.IsTokkyo_PCT Then
                        blnTokkyo = True
                    Else
                        blnJitsuyo = True
                    End If
                    If blnTokkyo AndAlso blnJitsuyo = True Then
                        Exit For
                    End If
                Next

                ' Both kinds marked gives Mixed, one kind gives the matching single value, and
                ' neither leaves None.
                If blnTokkyo AndAlso blnJitsuyo = True Then
                    result_ = EXIST_TOKKYO_JITSUYO_WORD.Mixed
                ElseIf blnTokkyo Then
                    result_ = EXIST_TOKKYO_JITSUYO_WORD.TokkyoOnly
                ElseIf blnJitsuyo Then
                    result_ = EXIST_TOKKYO_JITSUYO_WORD.JitsuyoOnly
                End If

                Return result_
            End Get
        End Property

        ''' <summary>
        ''' Scans only the warnings whose IsTokkyo_PCT is True and marks the PCT kind for each. The
        ''' decision chain below then maps the marks to Mixed, PCTOnly, DomesticOnly or None, in
        ''' that order.
        ''' </summary>
        Public ReadOnly Property ExistDomesticPCTWord() As EXIST_DOMESTIC_PCT_WORD
            Get
                Dim blnDomestic As Boolean = False
                Dim blnPCT As Boolean = False

                Dim result_ As EXIST_DOMESTIC_PCT_WORD = EXIST_DOMESTIC_PCT_WORD.None
                Dim warn As clsPatStory_DocCommon_CW.DataCheckWarn

                For Each warn In m_lstWarn.Where(Function(x) x.IsTokkyo_PCT = True)
                    If warn.IsTokkyo_PCT Then
                        blnPCT = True
                    Else
                        blnDomestic = True
                    End If
                    If blnPCT AndAlso blnDomestic = True Then
                        Exit For
                    End If
                Next

                If blnPCT AndAlso blnDomestic = True Then
                    result_ = EXIST_DOMESTIC_PCT_WORD.Mixed
                ElseIf blnPCT Then
                    result_ = EXIST_DOMESTIC_PCT_WORD.PCTOnly
                ElseIf blnDomestic Then
                    result_ = EXIST_DOMESTIC_PCT_WORD.DomesticOnly
                End If

                Return result_
            End Get
        End Property

        ''' <summary>
        ''' There are two paths. A SequentialWordColors or SearchTargetArea parameter is stored as
        ''' given, with no duplicate test and no exception words. A Nothing or String parameter is
        ''' deduplicated and has its exception words narrowed. A parameter of any other type leaves
        ''' warn as Nothing, so nothing is added.
        ''' </summary>
        Public Sub AddWarn(ByVal strDocID As String, ByVal strItemID As String, ByVal strItemName As String, ByVal cht As clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE, ByVal mdt As clsPatStory_DocCommon_CW.DataCheckWarn.MEDIUM_TYPE, ByVal wot As clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE, ByVal strMsg As String, Optional ByVal objPara As Object = Nothing, Optional ByVal astrExceptHilightWords() As String = Nothing, Optional blnIsTokkyo_PCT As Boolean = False)
            Dim strDocID_ As String = strDocID
            Dim strItemID_ As String = strItemID
            Dim cht_ As clsPatStory_DocCommon_CW.DataCheckWarn.CHECK_TYPE = cht
            Dim wot_ As clsPatStory_DocCommon_CW.DataCheckWarn.WARN_TYPE = wot
            Dim warn As clsPatStory_DocCommon_CW.DataCheckWarn = Nothing

            If (TypeOf objPara Is clsPatStory_DocCommon_CW.SequentialWordColors) OrElse (TypeOf objPara Is clsPatStory_DocCommon_CW.SearchTargetArea) Then
                warn = New clsPatStory_DocCommon_CW.DataCheckWarn(strDocID_,
                                  strItemID_,
                                  strItemName,
                                  cht_,
                                  mdt,
                                  wot_,
                                  strMsg,
                                  objPara,
                                  Nothing,
                                  blnIsTokkyo_PCT)

            ElseIf objPara Is Nothing OrElse (TypeOf objPara Is String) Then

                ' A Nothing parameter is handled as an empty string, so it matches existing
                ' warnings whose parameter text is also empty.
                Dim strTextPara_ As String = ""
                If objPara IsNot Nothing Then
                    strTextPara_ = CStr(objPara)
                End If

                ' A warning counts as a duplicate when an existing non-error warning has the same
                ' parameter text and Equals a probe built from the same IDs, types and flag. The
                ' probe has no message, parameter or words, so which fields matter is decided by
                ' DataCheckWarn.Equals.
                If Not m_lstWarn.Exists(Function(w) (Not w.Err) AndAlso
                  CStr(w.Para) = strTextPara_ AndAlso
                  w.Equals(New clsPatStory_DocCommon_CW.DataCheckWarn(strDocID_, strItemID_, strItemName, cht_, mdt, wot_, Nothing, Nothing, Nothing, blnIsTokkyo_PCT))) Then
                    Dim aryExceptWord_ As String() = Nothing

                    ' Narrowing only runs when there is parameter text and a word list. Otherwise
                    ' the warning is stored with no exception words.
                    If strTextPara_ <> "" AndAlso astrExceptHilightWords IsNot Nothing Then
                        Dim lstWord_ As List(Of String)
                        Dim aryCurrentWord_() As String
                        Dim lstCurrentWord_ As List(Of String)

                        ' Line feeds are turned into tabs first, so the parameter splits into
                        ' words on either character.
                        aryCurrentWord_ = Split(Replace(strTextPara_, vbLf, vbTab), vbTab)
                        lstCurrentWord_ = aryCurrentWord_.ToList()

                        lstWord_ = New List(Of String)

                        ' A word is kept only if it has not been kept already, does not equal a
                        ' whole word of the parameter, and appears inside at least one word. For
                        ' example, with parameter "abc<TAB>de" and words {"ab","de","x"}, only
                        ' "ab" survives.
                        For Each str As String In astrExceptHilightWords
                            If lstWord_.Contains(str) OrElse lstCurrentWord_.Contains(str) Then
                                Continue For
                            End If

                            If lstCurrentWord_.Exists(Function(w) w.IndexOf(str) >= 0) Then
                                lstWord_.Add(str)
                            End If
                        Next str

                        ' When no word survives, the array stays Nothing rather than becoming
                        ' empty.
                        If lstWord_.Count > 0 Then
                            aryExceptWord_ = lstWord_.ToArray()
                        End If
                    End If

                    warn = New clsPatStory_DocCommon_CW.DataCheckWarn(strDocID_,
                                  strItemID_,
                                  strItemName,
                                  cht_,
                                  mdt,
                                  wot_,
                                  strMsg,
                                  strTextPara_,
                                  aryExceptWord_,
                                  blnIsTokkyo_PCT)
                End If
            End If

            ' warn is still Nothing for duplicates and for unsupported parameter types, which is
            ' how both cases skip the add.
            If warn IsNot Nothing Then
                m_lstWarn.Add(warn)
            End If
        End Sub
    End Class
End Class

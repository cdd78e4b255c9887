Imports System.Windows.Forms
Imports PatStoryCW

''' <summary>The drafting jobs of the "说明书・说明书摘要" group write into the sections of a Chinese specification.</summary>
Public Class DraftingTests

    Private Const DOC As String = "说明书摘要" & vbLf & "本发明提供一种杯子。" & vbLf &
        "权利要求书" & vbLf &
        "1. 一种杯子，其特征在于，包括杯体（1）和杯盖（2）。" & vbLf &
        "2. 根据权利要求1所述的杯子，其特征在于，所述杯体（1）的侧面设有把手（3）。" & vbLf &
        "说明书" & vbLf & "水杯" & vbLf &
        "技术领域" & vbLf & "本发明涉及日用品。" & vbLf &
        "背景技术" & vbLf & "现有的杯子没有杯盖。" & vbLf &
        "发明内容" & vbLf & "本发明提供一种杯子。" & vbLf &
        "附图说明" & vbLf &
        "具体实施方式" & vbLf & "杯子包括杯体（1）、杯盖（2）、把手（3）和底座（4）。" & vbLf

    ' The claims as the FORM, OUTLINE and SUMMARY templates of the default theme rewrite them.
    Private Const CLAIM1 As String = "杯子,，包括杯体（1）和杯盖（2）"
    Private Const FORM_TEXT As String = "　下面将结合附图，对本申请中的技术方案进行描述。" & vbCr &
        "　应当理解，此处所描述的实施例仅仅是本发明一部分实施例，而不是全部的实施例，并不用于限定本发明。" & CLAIM1 & "。" & vbCr &
        "　在一个可选的实施例中，杯体（1）的侧面设有把手（3）。" & vbCr
    Private Const OUTLINE_TEXT As String = "　本发明的目的在于提供" & CLAIM1 & ",可以解决显示不均的问题。" & vbCr &
        "　在一些实施例中，杯体（1）的侧面设有把手（3）。" & vbCr

    ''' <summary>Several steps at once: the ticked steps run in their order; the abstract's picker closed with Cancel still writes claim 1.</summary>
    <Fact>
    Public Sub AllExecRunsTickedSteps()
        Using s As New AddInSession(DOC)
            s.Click("cmdAllExec")
            Dim dlg = s.WaitForm(Of dlgSelectSubjectText_CW)()
            s.OnUI(Sub() dlg.cmdCancel.PerformClick())
            Dim strText = s.Text
            Assert.Contains("说明书摘要" & vbCr & vbCr & "　本揭示提供一种" & CLAIM1 & "。" & vbCr & "本发明提供一种杯子。", strText)
            Assert.Contains("技术领域" & vbCr & "　本发明涉及[ ＠ ＠ ]技术领域，特别涉及一种杯子。" & vbCr, strText)
            Assert.Contains("本发明提供一种杯子。" & vbCr & OUTLINE_TEXT & "附图说明", strText)
            Assert.EndsWith("底座（4）。" & vbCr & FORM_TEXT, strText)
            Assert.DoesNotContain("附图标记说明", strText)
        End Using
    End Sub

    ''' <summary>The abstract: the modeless picker; OK appends claim 1 and the text selected in the document to the abstract.</summary>
    <Fact>
    Public Sub SummaryFromClaim1AndSelection()
        Using s As New AddInSession(DOC)
            s.Click("cmdRefSubject_ClaimToSummary")
            Dim dlg = s.WaitForm(Of dlgSelectSubjectText_CW)()
            s.OnUI(Sub()
                       Dim i = s.Document.Content.Text.IndexOf("现有的杯子没有杯盖")
                       s.Document.Range(i, i + 9).Select()
                   End Sub)
            ' OK is enabled once the picker shows the selection (it follows the document's selection).
            Dim dtEnd = Now.AddSeconds(10)
            Do Until s.OnUI(Function() dlg.cmdOK.Enabled) OrElse Now > dtEnd
                Threading.Thread.Sleep(200)
            Loop
            s.OnUI(Sub() dlg.cmdOK.PerformClick())
            Assert.StartsWith("说明书摘要" & vbCr & vbCr & "　本揭示提供一种" & CLAIM1 & "。现有的杯子没有杯盖。" & vbCr & "本发明提供一种杯子。" & vbCr, s.Text)
        End Using
    End Sub

    ''' <summary>Title, technical field and background: the title from the claim categories under a new 发明名称 heading, and the FIELD and BACKGROUND templates.</summary>
    <Fact>
    Public Sub TitleFieldBackgroundFromClaims()
        Using s As New AddInSession(DOC)
            s.Click("cmdRefClaimToTitleEtc")
            Assert.Contains("说明书" & vbCr & "发明名称" & vbCr & "一种杯子" & vbCr & "水杯" & vbCr &
                            "技术领域" & vbCr & "　本发明涉及[ ＠ ＠ ]技术领域，特别涉及一种杯子。" & vbCr & "本发明涉及日用品。" & vbCr &
                            "背景技术" & vbCr & "　在传统[ ＠ ＠ ]中,相当重要的议题。" & vbCr & "　因此，有必要提供杯子,以解决上述问题。" & vbCr & "现有的",
                            s.Text)
        End Using
    End Sub

    ''' <summary>The title step on a title that already reads 一种 and the categories: no second title paragraph.</summary>
    <Fact>
    Public Sub TitleAlreadyFromClaimsNotAddedAgain()
        Using s As New AddInSession(DOC.Replace("说明书" & vbLf & "水杯", "说明书" & vbLf & "发明名称" & vbLf & "一种杯子"))
            s.Click("cmdRefClaimToTitleEtc")
            Assert.Contains("说明书" & vbCr & "发明名称" & vbCr & "一种杯子" & vbCr & "技术领域" & vbCr, s.Text)
        End Using
    End Sub

    ''' <summary>The invention content: the independent and the dependent claim rewritten at the end of 发明内容.</summary>
    <Fact>
    Public Sub OutlineFromClaims()
        Using s As New AddInSession(DOC)
            s.Click("cmdRefOutlineToForm")
            Assert.Contains("发明内容" & vbCr & "本发明提供一种杯子。" & vbCr & OUTLINE_TEXT & "附图说明" & vbCr, s.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The figure descriptions and the figure-number scan: "图N…示意图" in the embodiment gives "图N为…。" under 附图说明, in number order
    ''' (9 before 10); a range 图2至图4 is one line and takes 3 and 4 with it (图3 later gets no line); a figure only
    ''' named in a sentence takes the rest of the sentence.
    ''' </summary>
    <Fact>
    Public Sub FigureDescriptionsFromEmbodiment()
        Dim strDoc = DOC.Replace("杯子包括杯体（1）、杯盖（2）、把手（3）和底座（4）。",
                                 "图10杯子的立体示意图。图2至图4杯盖的剖视示意图。图9杯体的俯视示意图。图3杯盖的局部示意图。把手见图5中的弧形。")
        Using s As New AddInSession(strDoc)
            s.Click("cmdRefFormToFig")
            Assert.Contains("附图说明" & vbCr & "图2至图4为杯盖的剖视示意图。" & vbCr & "图5为中的弧形。" & vbCr &
                            "图9为杯体的俯视示意图。" & vbCr & "图10为杯子的立体示意图。" & vbCr & "具体实施方式", s.Text)
        End Using
    End Sub

    ''' <summary>Two figures joined by 和 are one line that takes only those two: 图7 between them keeps its own line.</summary>
    <Fact>
    Public Sub FigureDescriptionsJoinedByAnd()
        Dim strDoc = DOC.Replace("杯子包括杯体（1）、杯盖（2）、把手（3）和底座（4）。", "图6和图8杯盖的剖视示意图。图7杯体的俯视示意图。")
        Using s As New AddInSession(strDoc)
            s.Click("cmdRefFormToFig")
            Assert.Contains("附图说明" & vbCr & "图6和图8为杯盖的剖视示意图。" & vbCr & "图7为杯体的俯视示意图。" & vbCr & "具体实施方式", s.Text)
        End Using
    End Sub

    ''' <summary>The reference-sign list: the signs of the keyword table whose names the claims use, in sign order, under a new 附图标记说明.</summary>
    <Fact>
    Public Sub SignListFromKeywordTable()
        Using s As New AddInSession(DOC)
            s.OnUI(Sub()
                       ' What the keyword pane leaves for the window: sign/name pairs.
                       Dim info As New rbnCW.SignNameInfo2
                       For Each kv In {"3=把手", "1=杯体", "4=底座", "2=杯盖"}
                           info.subSignNameAdd2(kv.Split("="c)(0), kv.Split("="c)(1))
                       Next
                       Globals.Ribbons.rbnCW.m_dicDocBySignName(s.Document.ActiveWindow) = info
                   End Sub)
            s.Click("cmdRefDocToSign")
            Assert.Contains("附图说明" & vbCr & "附图标记说明" & vbCr & "1 杯体;2 杯盖;3 把手。" & vbCr & "具体实施方式", s.Text)
        End Using
    End Sub

    ''' <summary>The figure descriptions after the reference-sign list: they go under 附图说明, above the 附图标记说明 that the list added.</summary>
    <Fact>
    Public Sub FigureDescriptionsAboveSignList()
        Dim strDoc = DOC.Replace("杯子包括", "图1杯子的立体示意图。图2杯盖的剖视示意图。杯子包括")
        Using s As New AddInSession(strDoc)
            s.OnUI(Sub()
                       Dim info As New rbnCW.SignNameInfo2
                       info.subSignNameAdd2("1", "杯体")
                       Globals.Ribbons.rbnCW.m_dicDocBySignName(s.Document.ActiveWindow) = info
                   End Sub)
            s.Click("cmdRefDocToSign")
            s.Click("cmdRefFormToFig")
            Assert.Contains("附图说明" & vbCr & "图1为杯子的立体示意图。" & vbCr & "图2为杯盖的剖视示意图。" & vbCr &
                            "附图标记说明" & vbCr & "1 杯体。" & vbCr & "具体实施方式", s.Text)
        End Using
    End Sub

    ''' <summary>The embodiment text: the claims rewritten with the FORM template at the end of 具体实施方式.</summary>
    <Fact>
    Public Sub EmbodimentFromClaims()
        Using s As New AddInSession(DOC)
            s.Click("cmdRefClaimToForm")
            Assert.EndsWith("底座（4）。" & vbCr & FORM_TEXT, s.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Claim dependency: "权利要求1或2" and "1至3中任一项" name each parent, an independent claim has none and its own
    ''' category, and a reference to a later claim is an error.
    ''' </summary>
    <Fact>
    Public Sub ClaimDependency()
        Dim strDoc = "权利要求书" & vbLf &
            "1. 一种杯子，其特征在于，包括杯体（1）。" & vbLf &
            "2. 根据权利要求1所述的杯子，其特征在于，所述杯体（1）设有把手（3）。" & vbLf &
            "3. 根据权利要求1或2所述的杯子，其特征在于，所述把手（3）为弧形。" & vbLf &
            "4. 根据权利要求1至3中任一项所述的杯子，其特征在于，所述杯体（1）为圆形。" & vbLf &
            "5. 一种杯子的制造方法，其特征在于，包括：成型杯体（1）。" & vbLf &
            "6. 根据权利要求7所述的杯子，其特征在于，所述杯体（1）为方形。" & vbLf &
            "7. 根据权利要求5所述的制造方法，其特征在于，所述杯体（1）为陶瓷。" & vbLf &
            "说明书" & vbLf & "杯子" & vbLf & "技术领域" & vbLf & "本发明涉及一种杯子。" & vbLf
        Using s As New AddInSession(strDoc)
            Dim cc = s.OnUI(Function()
                                Dim win = s.Document.ActiveWindow
                                Dim dr As New clsPatStoryCW_BL.DocRange(win, False)
                                Return New clsPatStory2BL_CW.ClaimCheck(dr.SpecificationDocData, dr.ClaimDocData, False, Nothing, True, Nothing, True, win, Globals.Ribbons.rbnCW, Nothing)
                            End Function)
            Dim deps = cc.ClaimDependInfoList.ToDictionary(Function(d) d.ClaimNo, Function(d) String.Join(",", d.ParentList.Select(Function(p) p.ClaimNo)) & " " & d.Category)
            Assert.Equal(" 杯子", deps(1))
            Assert.Equal("1 杯子", deps(2))
            Assert.Equal("1,2 杯子", deps(3))
            Assert.Equal("1,2,3 杯子", deps(4))
            Assert.Equal(" 杯子的制造方法", deps(5))
            Assert.Equal("5 制造方法", deps(7))
            Assert.Contains(cc.ErrorList, Function(e) e.ClaimNo = 6 AndAlso e.ErrType = clsPatStory2BL_CW.ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend)
            Assert.DoesNotContain(cc.ErrorList, Function(e) e.ClaimNo = 3 AndAlso e.ErrType = clsPatStory2BL_CW.ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.IllegalDepend)
        End Using
    End Sub

    ''' <summary>Claim dependency: "权利要求10或11" cites one of two parents, like "权利要求1或2".</summary>
    <Fact>
    Public Sub TwoDigitAlternativeParentsAreSelective()
        Dim cdi As New clsPatStory2BL_CW.ClaimDependInfo(12, "根据权利要求10或11所述的杯子，其特征在于，所述把手（3）为弧形。", Nothing)
        Assert.Equal({10, 11}, cdi.ParentList.Select(Function(p) p.ClaimNo))
        Assert.DoesNotContain(cdi.ErrorList, Function(e) e.ErrType = clsPatStory2BL_CW.ClaimDependErr.CLAIM_DEPEND_ERR_TYPE.UnUniqueExpression)
    End Sub

End Class

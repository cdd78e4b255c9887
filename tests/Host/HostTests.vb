''' <summary>W0: the Word stand-in opens a document and loads the add-in; the ribbon's Load asks the licence manager.</summary>
Public Class HostTests

    <Fact>
    Public Sub RibbonLoadLeavesOnlyInfoEnabledWhenLicenceRefused()
        Dim strHome As String = NewTempDir()
        Dim strDoc As String = Path.Combine(strHome, "doc.txt")
        File.WriteAllText(strDoc, "权利要求书" & vbLf & "1. 一种杯子，包括杯体（1）。" & vbLf)
        Dim strOut As String = Nothing
        Dim intRc As Integer = RunMono(Path.Combine(OutDir, "WordHost.exe"), strHome, strOut, strDoc, "/dump")

        Assert.True(intRc = 0, strOut)
        ' The licence stand-in refuses: the checking tab is hidden, the claim group's controls are disabled,
        ' and the Info group's stay enabled.
        Assert.Contains("tab tabCheckCW ""  检查支援 "" enabled=True visible=False", strOut)
        Assert.Contains("button cmdResetClaimNo", strOut)
        Assert.Matches("button cmdResetClaimNo "".*"" enabled=False", strOut)
        Assert.Matches("button cmdAbout "".*"" enabled=True", strOut)
    End Sub

End Class

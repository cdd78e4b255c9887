''' <summary>The Word stand-in opens a document and loads the add-in the way VSTO does.</summary>
Public Class HostTests

    ''' <summary>
    ''' Startup and the ribbon's Load run: the licence stand-in refuses, so the checking tab is hidden, the claim
    ''' group is disabled and only the Info group stays enabled; SetInit fills the theme drop-down (the phrase engine
    ''' it starts is registered under HKLM in a registry of the run's own, its firewall notice already dismissed).
    ''' </summary>
    <Fact>
    Public Sub LoadRefusedByLicenceLeavesOnlyInfoEnabled()
        Dim strHome As String = NewTempDir()
        Dim strReg As String = Path.Combine(strHome, "registry")
        Dim strKey As String = Path.Combine(strReg, "LocalMachine", "software", "tornetix", "patstory_ai")
        Directory.CreateDirectory(strKey)
        File.WriteAllText(Path.Combine(strKey, "values.xml"), "<values><value name=""Path"" type=""string"">" & OutDir & "</value></values>")
        Directory.CreateDirectory(Path.Combine(strHome, "TorneTix", "PatStoryCW"))
        File.WriteAllText(Path.Combine(strHome, "TorneTix", "PatStoryCW", "PatStoryCW_ini.xml"),
                          "<PARAMS><param><AI_WIN_FIREWALL>1</AI_WIN_FIREWALL></param></PARAMS>")
        Dim strDoc As String = Path.Combine(strHome, "doc.txt")
        File.WriteAllText(strDoc, "权利要求书" & vbLf & "1. 一种杯子，包括杯体（1）。" & vbLf)

        Dim strOut As String = Nothing
        Dim intRc As Integer
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", strReg)
        Try
            intRc = RunMono(Path.Combine(OutDir, "WordHost.exe"), strHome, strOut, strDoc, "/dump")
        Finally
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Nothing)
        End Try

        Assert.True(intRc = 0, strOut)
        Assert.Contains("tab tabCheckCW ""  检查支援 "" enabled=True visible=False", strOut)
        Assert.Matches("button cmdResetClaimNo "".*"" enabled=False", strOut)
        Assert.Matches("button cmdAbout "".*"" enabled=True", strOut)
        Assert.Matches("dropdown ddnEditTheme .*\n\s+item ", strOut)
    End Sub

End Class

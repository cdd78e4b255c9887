Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon

''' <summary>The add-in's settings, version and help, behind the licence gate.</summary>
Public Class SettingsTests

    Private Const DOC As String = "权利要求书" & vbLf & "1. 一种杯子，包括杯体（1）。" & vbLf

    Private Shared ReadOnly Property UserDir As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TorneTix", "PatStoryCW")
        End Get
    End Property

    ''' <summary>Runs a test that changes the user settings, then puts the settings files back for the other tests.</summary>
    Private Shared Sub WithUserFiles(strIni As String, act As Action)
        ' The session's setup (its firewall notice dismissed in the settings) comes first, so it is kept.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(AddInSession).TypeHandle)
        Dim dicKeep = {"PatStoryCW_ini.xml", "SK_Setting.xml"}.ToDictionary(Function(f) f, Function(f) If(File.Exists(Path.Combine(UserDir, f)), File.ReadAllText(Path.Combine(UserDir, f)), Nothing))
        Try
            Directory.CreateDirectory(UserDir)
            If strIni IsNot Nothing Then File.WriteAllText(Path.Combine(UserDir, "PatStoryCW_ini.xml"), "<root><param><AI_WIN_FIREWALL>1</AI_WIN_FIREWALL>" & strIni & "</param></root>")
            act()
        Finally
            For Each kv In dicKeep
                If kv.Value Is Nothing Then File.Delete(Path.Combine(UserDir, kv.Key)) Else File.WriteAllText(Path.Combine(UserDir, kv.Key), kv.Value)
            Next
        End Try
    End Sub

    Private Shared Function UserPara(strKey As String) As String
        Return CStr(PatStoryCW.clsUtil_CW.GetAppUserPara("")(strKey))
    End Function

    ''' <summary>The theme chosen in the drop-down is saved to the user settings, and the next start selects it again.</summary>
    <Fact>
    Public Sub ThemeChosenIsSavedAndReadBack()
        Dim strTheme = Path.Combine(NewTempDir(), "themes.txml")
        Dim thm As New PatStoryCW.EditThemeSetting()
        thm.ThemeList.Add(New PatStoryCW.EditThemeSetting.EditTheme(1, "专利主题"))
        thm.SaveXml(strTheme)
        WithUserFiles("<EDIT_THEME_XML>" & strTheme & "</EDIT_THEME_XML>",
            Sub()
                Using s As New AddInSession(DOC)
                    Dim ddn = DirectCast(s.Control("ddnEditTheme"), RibbonDropDown)
                    s.Click("ddnEditTheme", s.OnUI(Function() ddn.Items.First(Function(it) it.Label = "专利主题")))
                End Using
                Assert.Equal("1", UserPara("EDIT_THEME_ID"))
                Using s As New AddInSession(DOC)
                    Dim ddn = DirectCast(s.Control("ddnEditTheme"), RibbonDropDown)
                    Assert.Equal("专利主题", s.OnUI(Function() ddn.SelectedItem.Label))
                End Using
            End Sub)
    End Sub

    ''' <summary>A theme added in the template editor is saved as a *.txml file, which becomes the drop-down's theme file.</summary>
    <Fact>
    Public Sub EditedThemeIsSavedToFile()
        Dim strTheme = Path.Combine(NewTempDir(), "mine.txml")
        WithUserFiles(Nothing,
            Sub()
                Using s As New AddInSession(DOC)
                    s.ClickAsync("cmdEditDocInfoSetUp")
                    Dim dlg = s.WaitForm(Of PatStoryCW.dlgEditThemeSetUp_CW)()
                    s.OnUI(Sub()
                               dlg.cmdAddTheme.PerformClick()
                               dlg.txtTheme.Text = "机械主题"
                               dlg.BeginInvoke(New Action(Sub() dlg.cmdOK.PerformClick()))
                           End Sub)
                    ' The file dialog (Mono's own form): the file name, then Save.
                    Dim frmSave = s.WaitForm(Of Form)(Function(f) f.Text = "Save As")
                    s.OnUI(Sub()
                               frmSave.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "(无题)").Text = strTheme
                               frmSave.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                           End Sub)
                    s.WaitForm(Of PatStoryCW.dlgEditThemeSetUp_CW)(Function(f) f.Text.EndsWith("mine.txml"))
                    s.OnUI(Sub() dlg.Close())
                    Dim ddn = DirectCast(s.Control("ddnEditTheme"), RibbonDropDown)
                    Assert.Contains("机械主题", s.OnUI(Function() String.Join("|", ddn.Items.Select(Function(it) it.Label))))
                End Using
                Assert.Contains("机械主题", File.ReadAllText(strTheme))
                Assert.Equal(strTheme, UserPara("EDIT_THEME_XML"))
            End Sub)
    End Sub

    ''' <summary>A key given to a function in the shortcut dialog is saved to the user's key file and read back.</summary>
    <Fact>
    Public Sub ShortcutKeyIsSavedAndReloaded()
        WithUserFiles(Nothing,
            Sub()
                Using s As New AddInSession(DOC)
                    s.ClickAsync("cmdSetShortCut")
                    Dim dlg = s.WaitForm(Of PatStoryCW.dlgSetShortCutKeyCW)()
                    s.OnUI(Sub()
                               dlg.lvwSK.Items.Cast(Of ListViewItem)().First(Function(it) CStr(it.Tag) = "About").Selected = True
                               GetType(Control).GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.lvwSK, {New PreviewKeyDownEventArgs(Keys.F3)})
                               dlg.cmdOK.PerformClick()
                           End Sub)
                End Using
                Assert.Equal("About", New PatStoryCW.ShortCutKeyInfo().GetFuncIDByKey(Keys.F3))
            End Sub)
    End Sub

    ''' <summary>The reset clears the "don't show again" flags in the user settings.</summary>
    <Fact>
    Public Sub ResetClearsDontShowAgainFlags()
        WithUserFiles("<REJECT_SIGN_NAME_WARN>1</REJECT_SIGN_NAME_WARN><REJECT_IMPORT_DOC_TEXT_WARN>1</REJECT_IMPORT_DOC_TEXT_WARN><CHECK_SIGNNAME_MSG>1</CHECK_SIGNNAME_MSG>",
            Sub()
                Using s As New AddInSession(DOC)
                    s.ClickAsync("cmdClearSet")
                    Dim frm = s.WaitForm(Of Form)(Function(f) f.Text = "完成")
                    s.OnUI(Sub() frm.Close())
                End Using
                Assert.Equal("", UserPara("REJECT_SIGN_NAME_WARN"))
                Assert.Equal("", UserPara("REJECT_IMPORT_DOC_TEXT_WARN"))
                Assert.Equal("", UserPara("CHECK_SIGNNAME_MSG"))
                Assert.Equal("1", UserPara("AI_WIN_FIREWALL"))
            End Sub)
    End Sub

    ''' <summary>About shows the version; the key registration goes to the licence manager, which refuses, so the dialog stays open and nothing is unlocked.</summary>
    <Fact>
    Public Sub AboutShowsVersionAndRegistrationIsRefused()
        Using s As New AddInSession(DOC)
            s.ClickAsync("cmdAbout")
            Dim dlg = s.WaitForm(Of PatStoryCW.dlgAbout_CW)()
            Assert.Equal("Version " & GetType(PatStoryCW.rbnCW).Assembly.GetName().Version.ToString(), s.OnUI(Function() dlg.lblVersion.Text))
            s.OnUI(Sub() dlg.cmdInputProductKey.PerformClick())
            Assert.True(s.OnUI(Function() dlg.Visible))
            Assert.False(s.OnUI(Function() PatStoryCW.Globals.ThisAddIn_CW.AllowUse_App OrElse PatStoryCW.Globals.ThisAddIn_CW.AllowUse_Chk))
            s.OnUI(Sub() dlg.cmdOK.PerformClick())
            s.Settle()
            Assert.False(s.OnUI(Function() s.Control("cmdResetClaimNo").Enabled))
        End Using
    End Sub

    ''' <summary>
    ''' Web help hands the help page's address to the shell. Mono 6.8 first runs the address as a program path
    ''' from the current folder (its hand-off to xdg-open never comes: a fault of that runtime), so a recording script
    ''' placed there sees the address: no browser, no network.
    ''' </summary>
    <Fact>
    Public Sub HelpOpensHelpPage()
        Dim strDir = NewTempDir()
        Dim strLog = Path.Combine(strDir, "opened.txt")
        Dim strScript = Path.Combine(strDir, "http:", "help.example", "typec_all.html")
        Directory.CreateDirectory(Path.GetDirectoryName(strScript))
        File.WriteAllText(strScript, "#!/bin/sh" & vbLf & "echo ""$0"" > '" & strLog & "'" & vbLf)
        Process.Start("chmod", "+x """ & strScript & """").WaitForExit()
        Dim strCurDir = Environment.CurrentDirectory
        Environment.CurrentDirectory = strDir
        Try
            Using s As New AddInSession(DOC)
                s.ClickAsync("cmdHelp")
                Dim dtEnd = Now.AddSeconds(30)
                Do Until File.Exists(strLog) OrElse Now > dtEnd
                    Threading.Thread.Sleep(200)
                Loop
            End Using
        Finally
            Environment.CurrentDirectory = strCurDir
        End Try
        Assert.EndsWith("http://help.example/typec_all.html", File.ReadAllText(strLog).Trim())
    End Sub

End Class

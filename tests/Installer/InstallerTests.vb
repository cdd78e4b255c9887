Imports System.IO.Compression

''' <summary>The installer unpacks PSCW.dat, registers the add-in and runs setup.exe.</summary>
' Under Mono the Documents folder (SpecialFolder.Personal) is HOME itself.
Public Class InstallerTests

    ''' <summary>
    ''' Copies the built installer into a fresh folder and returns it; with withData it also zips a
    ''' folder holding the stub setup.exe and a readme into PSCW.dat beside the installer.
    ''' </summary>
    Private Function PrepareInstaller(withData As Boolean) As String
        Dim strDir = NewTempDir()
        File.Copy(Path.Combine(OutDir, "PSCWSet.exe"), Path.Combine(strDir, "PSCWSet.exe"))
        If withData Then
            Dim strPack = NewTempDir()
            File.Copy(Path.Combine(OutDir, "stubs", "setup.exe"), Path.Combine(strPack, "setup.exe"))
            File.WriteAllText(Path.Combine(strPack, "readme.txt"), "add-in files")
            ' The readme text "add-in files" is what the first test reads back from the add-in
            ' folder to prove the old read-only copy was replaced.
            ZipFile.CreateFromDirectory(strPack, Path.Combine(strDir, "PSCW.dat"))
        End If
        Return strDir
    End Function

    <Fact>
    Public Sub Install_UnpacksRunsSetupAndReturnsItsCode()
        Dim strDir = PrepareInstaller(True)
        Dim strHome = NewTempDir()
        Dim strAddIn = Path.Combine(strHome, "TorneTix", "PatStoryCW", "AddIn")
        Directory.CreateDirectory(strAddIn)
        ' An old read-only file is overwritten.
        File.WriteAllText(Path.Combine(strAddIn, "readme.txt"), "old")
        File.SetAttributes(Path.Combine(strAddIn, "readme.txt"), FileAttributes.ReadOnly)

        Dim strOut As String = ""
        ' strOut receives the run's output and becomes the failure message when the exit code is
        ' not 0.
        Dim ret = RunMono(Path.Combine(strDir, "PSCWSet.exe"), strHome, strOut)

        Assert.True(ret = 0, strOut)
        Assert.Equal("add-in files", File.ReadAllText(Path.Combine(strAddIn, "readme.txt")))
        Assert.True(File.Exists(Path.Combine(strAddIn, "setup.exe")))
        ' setup.exe ran: it registered the add-in key; a second install then sets LoadBehavior.
        ret = RunMono(Path.Combine(strDir, "PSCWSet.exe"), strHome, strOut)
        Assert.Equal(0, ret)
        ' Mono keeps the registry as values.xml files under HOME/.mono/registry; the path is
        ' lower-cased with forward slashes so the match ignores case and separator, and Single
        ' fails unless exactly one such file matches.
        Dim strReg = Directory.GetFiles(Path.Combine(strHome, ".mono", "registry"), "values.xml", SearchOption.AllDirectories).
            Where(Function(f) f.Replace("\", "/").ToLower().Contains("addins/patstorycw")).Single()
        Assert.Contains("LoadBehavior", File.ReadAllText(strReg))
    End Sub

    <Fact>
    Public Sub Install_WithoutDataFile_LogsAndReturns1()
        Dim strDir = PrepareInstaller(False)
        Dim strHome = NewTempDir()
        Dim strOut As String = ""
        Dim ret = RunMono(Path.Combine(strDir, "PSCWSet.exe"), strHome, strOut)

        Assert.Equal(1, ret)
        Dim strLogDir = Path.Combine(strHome, "TorneTix", "PatStoryCW")
        ' GetFiles throws if the installer never created this folder, which also fails the test;
        ' each top-level file is then searched for the missing file's name.
        Dim logs = Directory.GetFiles(strLogDir, "*.*", SearchOption.TopDirectoryOnly)
        Assert.NotEmpty(logs)
        Assert.Contains(logs, Function(f) File.ReadAllText(f).Contains("PSCW.dat"))
    End Sub

End Class

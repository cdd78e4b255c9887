Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Figure images (a PNG, a BMP, the pages of a PDF, through Ghostscript, and of a TIFF) inserted under their 图N in 说明书附图.</summary>
Public Class ImageTests

    ' Ghostscript as the add-in finds it (once a process, so before any session): gswin32c.exe beside the GS_DLL of a key
    ' under HKLM\SOFTWARE\GPL Ghostscript.
    Shared Sub New()
        Dim strGs = NewTempDir()
        ExampleTests.Run("ln", "-s /usr/bin/gs """ & Path.Combine(strGs, "gswin32c.exe") & """")
        Using key = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32).CreateSubKey("SOFTWARE\GPL Ghostscript\10.00")
            key.SetValue("GS_DLL", Path.Combine(strGs, "gsdll32.dll"))
        End Using
    End Sub

    ' 插入图像 → a PNG (made gray in dlgSelectInsImageType_CW) goes under 图1, the PDF's second page under 图2 (its first is left out).
    <Fact>
    Public Sub InsertImage_PngAndPdfPageUnderTheirFigures()
        Dim strDir = NewTempDir()
        Using bmp As New Bitmap(300, 200)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(Path.Combine(strDir, "fig.png"), Imaging.ImageFormat.Png)
        End Using
        ExampleTests.Run("gs", "-q -dBATCH -dNOPAUSE -sDEVICE=pdfwrite -o """ & Path.Combine(strDir, "pages.pdf") & """ -c ""<</PageSize [144 72]>> setpagedevice showpage 0 0 1 setrgbcolor 0 0 72 72 rectfill showpage""")

        Dim strDoc = File.ReadAllText(Path.Combine(OutDir, "..", "stubs", "Host", "sample.txt")) & "说明书附图" & vbLf & "图1" & vbLf & "图2" & vbLf
        Using s As New AddInSession(strDoc)
            s.OnUI(Sub() s.Document.DoNotAutoCompressPictures = True)
            ' Three thumbnails: the PNG and the PDF's two pages (counted by iTextSharp, drawn by Ghostscript).
            Dim tmbs = ChooseFiles(s, strDir, "fig.png", "pages.pdf")
            Assert.Equal({"fig.png", "pages.pdf(1)", "pages.pdf(2)"}, tmbs.Select(Function(t) Path.GetFileName(t.ImageInfo.DisplayName)).OrderBy(Function(x) x).ToArray())
            Dim png = tmbs.Single(Function(t) t.ImageInfo.DisplayName.EndsWith("fig.png"))
            Dim page2 = tmbs.Single(Function(t) t.ImageInfo.DisplayName.EndsWith("(2)"))
            s.OnUI(Sub()
                       tmbs.Single(Function(t) t.ImageInfo.DisplayName.EndsWith("(1)")).chkImport.Checked = False
                       page2.cboDocType.SelectedValue = "FIGURE"
                       page2.cboImageNo.Text = "图2"
                       png.cboImageNo.Text = "图1"
                   End Sub)
            s.Host.BeginInvoke(New Action(Sub() png.cmdPreviewImage.PerformClick()))
            Dim typ = s.WaitForm(Of PatStoryCW.dlgSelectInsImageType_CW)()
            s.OnUI(Sub()
                       typ.rdoGrayScale.Checked = True
                       typ.cmdOK.PerformClick()
                   End Sub)
            ExampleTests.WaitUntil(s, Function() typ.IsDisposed)
            Insert(s)

            ' Each picture is a paragraph of its own just before its number: the PNG (3:2) as a gray JPEG, the page (2:1) as PNG.
            Dim strText = s.Text
            Assert.EndsWith("说明书附图" & vbCr & ChrW(1) & vbCr & "图1" & vbCr & ChrW(1) & vbCr & "图2" & vbCr, strText)
            Dim shps = s.OnUI(Function() s.Document.InlineShapes.Cast(Of Microsoft.Office.Interop.Word.InlineShape).ToList())
            Assert.Equal({".jpg", ".png"}, shps.Select(Function(x) Path.GetExtension(x.FileName)).ToArray())
            Assert.Equal({1.5, 2.0}, shps.Select(Function(x) Math.Round(x.Width / x.Height, 2)).ToArray())
        End Using
    End Sub

    ' 插入图像 → a BMP (libgdiplus reads no dpi from one) under 图1, the two pages of a TIFF (1:2, 2:1) under 图2 and 图3;
    ' a second 插入图像, on the document that now holds pictures, puts the BMP under 图4.
    <Fact>
    Public Sub InsertImage_BmpAndTiffPagesThenAgain()
        Dim strDir = NewTempDir()
        Using bmp As New Bitmap(300, 200)
            bmp.Save(Path.Combine(strDir, "fig.bmp"), Imaging.ImageFormat.Bmp)
        End Using
        ExampleTests.Run("gs", "-q -dBATCH -dNOPAUSE -sDEVICE=tiff24nc -r72 -o """ & Path.Combine(strDir, "pages.tif") & """ -c ""<</PageSize [72 144]>> setpagedevice showpage <</PageSize [144 72]>> setpagedevice showpage""")

        Using s As New AddInSession(ExampleTests.SAMPLE & "说明书附图" & vbLf & "图1" & vbLf & "图2" & vbLf & "图3" & vbLf & "图4" & vbLf)
            s.OnUI(Sub() s.Document.DoNotAutoCompressPictures = True)
            For Each run In {({"fig.bmp", "pages.tif"}, {"图1", "图2", "图3"}), ({"fig.bmp"}, {"图4"})}
                Dim tmbs = ChooseFiles(s, strDir, run.Item1).OrderBy(Function(t) t.ImageInfo.DisplayName).ToList()
                Assert.Equal(run.Item2.Length, tmbs.Count)
                s.OnUI(Sub()
                           For i = 0 To tmbs.Count - 1
                               tmbs(i).cboDocType.SelectedValue = "FIGURE"
                               tmbs(i).cboImageNo.Text = run.Item2(i)
                           Next
                       End Sub)
                Insert(s)
            Next

            Assert.EndsWith("说明书附图" & vbCr & String.Concat({1, 2, 3, 4}.Select(Function(n) ChrW(1) & vbCr & "图" & n & vbCr)), s.Text)
            Dim shps = s.OnUI(Function() s.Document.InlineShapes.Cast(Of Microsoft.Office.Interop.Word.InlineShape).ToList())
            Assert.Equal({1.5, 0.5, 2.0, 1.5}, shps.Select(Function(x) Math.Round(x.Width / x.Height, 2)).ToArray())
        End Using
    End Sub

    ''' <summary>插入图像 with these files of strDir typed into Mono's file dialog (a form of its own); the thumbnails shown.</summary>
    Private Shared Function ChooseFiles(s As AddInSession, strDir As String, ParamArray astrFiles() As String) As List(Of PatStoryCW.ctrInsImageThumbNail_CW)
        s.ClickAsync("cmdInsertImage")
        ExampleTests.WaitUntil(s, Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType().Name = "DialogForm"))
        s.OnUI(Sub()
                   Dim ofd = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "DialogForm")
                   ExampleTests.All(ofd).OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text =
                       String.Join(" ", astrFiles.Select(Function(f) """" & Path.Combine(strDir, f) & """"))
                   s.Host.BeginInvoke(New Action(Sub() ExampleTests.All(ofd).OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()))
               End Sub)
        Dim dlg = s.WaitForm(Of PatStoryCW.dlgSelectInsImageFile_CW)()
        Return s.OnUI(Function() dlg.pnlImage.Controls.OfType(Of PatStoryCW.ctrInsImageThumbNail_CW).ToList())
    End Function

    ''' <summary>OK in the selection dialog, the completion message 完成 answered; the progress dialog closes.</summary>
    Private Shared Sub Insert(s As AddInSession)
        Dim dlg = s.WaitForm(Of PatStoryCW.dlgSelectInsImageFile_CW)()
        s.Host.BeginInvoke(New Action(Sub() dlg.cmdOK.PerformClick()))
        Dim done = s.WaitForm(Of Form)(Function(f) f.Text = "完成")
        s.OnUI(Sub() done.Close())
        ExampleTests.WaitUntil(s, Function() Not Application.OpenForms.OfType(Of PatStoryCW.dlgInsertImage_CW).Any())
    End Sub

End Class

' Stand-in for MsPaint.exe, which can't be had here: the add-in starts it with an image file
' (a saved figure) to show it. It opens the image named on its command line in a window.
Imports System.Drawing
Imports System.Windows.Forms

Module MsPaint
    <STAThread()>
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 OrElse Not IO.File.Exists(args(0)) Then
            Console.Error.WriteLine("MsPaint: no image file.")
            Return 1
        End If

        '画像を読み込んでウィンドウに表示する（ファイルはロックしない）
        Dim img As Image
        Using fs As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Using imgFile As Image = Image.FromStream(fs)
                img = New Bitmap(imgFile)
            End Using
        End Using

        Using frm As New Form
            frm.Text = IO.Path.GetFileName(args(0)) & " - Paint"
            frm.ClientSize = New Size(Math.Min(img.Width, 1200), Math.Min(img.Height, 900))
            Dim pic As New PictureBox
            pic.Dock = DockStyle.Fill
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.Image = img
            frm.Controls.Add(pic)
            Application.Run(frm)
        End Using
        Return 0
    End Function
End Module
